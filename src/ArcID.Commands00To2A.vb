' Supplies fixed command identifiers as read-only properties. Each property builds a new ESRI UID
' object, assigns a hard-coded GUID string to its Value, and returns it. No state is kept between
' calls: every read creates a fresh UIDClass instance, so a caller can change or hold the returned
' object without affecting another caller or a later read. Some strings end in a colon and a
' number, which lets several properties share one class GUID and differ only by subtype. The
' properties run in ascending order of their GUID text, and a new entry belongs at its sorted
' position so the order holds.
Partial Module ArcID
    ''' <summary>
    ''' Every property in the module uses this same getter: create, assign Value, return. Nothing is
    ''' cached, so two reads of one property give two distinct objects. A reference test with Is
    ''' between them is False. Only their Value text matches.
    ''' </summary>
    Public ReadOnly Property Georeferencing_ControlPointAbortItem() As ESRI.ArcGIS.esriSystem.UID
        Get
            ' The variable is typed as the UID interface but created from the UIDClass coclass,
            ' which is how COM interop makes a creatable ESRI object. Callers only ever see the
            ' interface.
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            ' The braced GUID has no colon suffix, so this UID names the class alone without a
            ' subtype. The suffixed strings further down differ from it in this way.
            uidValue.Value = "{00FDB8B2-F174-4485-B181-03C18073BC1D}"
            ' The new object is handed over directly, so ownership passes to the caller on every
            ' read.
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Entries are ordered by GUID, not by name prefix. Editor_ entries therefore appear at three
    ''' places in this module (here, Editor_Connect and Editor_CopyParallel), so look them up by
    ''' name rather than expecting them grouped.
    ''' </summary>
    Public ReadOnly Property Editor_ShowCache() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0284C704-75C5-4B28-AA41-49E0F2B44AE0}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' This GUID and the next differ only in the last character of the first group (…D1 against
    ''' …D2). A one-character slip in either string would silently select the neighbouring command
    ''' instead of failing.
    ''' </summary>
    Public ReadOnly Property SketchTool_Angle() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{02D578D1-42AB-11D2-84D6-0000F875B9C6}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Shares every group but the first with SketchTool_Angle, so keep this pair together when
    ''' re-sorting.
    ''' </summary>
    Public ReadOnly Property SketchTool_Distance() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{02D578D2-42AB-11D2-84D6-0000F875B9C6}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Its first group sorts between 02D578D2 and 06A40B04, which fixes its position between the
    ''' sketch pair and PageLayout_NewEllipse.
    ''' </summary>
    Public ReadOnly Property PageLayout_GeometryElementDifference() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{036BA451-E983-11D3-A005-00C04F6BC8DD}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property PageLayout_NewEllipse() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{06A40B04-C603-11D2-9F28-00C04F6BC8DD}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Ordering compares the GUID text character by character: 06A40B04 comes before 06C532B2
    ''' because A sorts before C at the third character.
    ''' </summary>
    Public ReadOnly Property Query_SelectableLayers() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{06C532B2-051E-43C3-A3B7-4C9DE569373A}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' The flag and barrier identifiers with the UtilityNetworkAnalysis_ prefix are spread through
    ''' the file (here, JunctionFlag, JunctionBarrier), because their first groups differ while
    ''' their last three groups match.
    ''' </summary>
    Public ReadOnly Property UtilityNetworkAnalysis_EdgeFlag() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0768070F-D8E7-11D2-9F4F-00C04F6BDF0E}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' This starts a run of five consecutive GUIDs, 0830FB32 through 0830FB36, with identical
    ''' remaining groups. Each PanZoom_ property in the run differs from the next only by one in the
    ''' last hex digit of the first group.
    ''' </summary>
    Public ReadOnly Property PanZoom_Pan() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0830FB32-7EE6-11D0-87EC-080009EC732A}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property PanZoom_ZoomInFixed() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0830FB33-7EE6-11D0-87EC-080009EC732A}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property PanZoom_ZoomOutFixed() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0830FB34-7EE6-11D0-87EC-080009EC732A}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property PanZoom_FullExtent() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0830FB35-7EE6-11D0-87EC-080009EC732A}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Last of the 0830FB3x run. PanZoom_ClearMapRotation uses an unrelated GUID and sits much
    ''' later, near 20E5982F, by sort order.
    ''' </summary>
    Public ReadOnly Property PanZoom_Rotate() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0830FB36-7EE6-11D0-87EC-080009EC732A}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' The single Font_ entry. It sits between the PanZoom run and the snap run purely by its 08C6
    ''' prefix.
    ''' </summary>
    Public ReadOnly Property Font_Color() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{08C6EA8D-E7BC-11D2-9F57-00C04F6BC6A5}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' First of four snap entries, 0A6CCB93 to 0A6CCB96, that share all later groups. They work the
    ''' same way as the PanZoom run: adjacent values, distinct classes, no subtype suffix.
    ''' </summary>
    Public ReadOnly Property PageLayout_SnapToRulers() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0A6CCB93-A9A3-11D2-87F2-0000F8751720}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property PageLayout_SnapToGrid() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0A6CCB94-A9A3-11D2-87F2-0000F8751720}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property PageLayout_SnapToGuides() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0A6CCB95-A9A3-11D2-87F2-0000F8751720}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Ends the snap run at …96. A new snap-style entry with …97 would belong directly after it.
    ''' </summary>
    Public ReadOnly Property PageLayout_SnapToMargins() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0A6CCB96-A9A3-11D2-87F2-0000F8751720}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Its first group 0A6FBDFB sorts after 0A6CCB96 because F follows C at the fourth character,
    ''' which places it after the snap run.
    ''' </summary>
    Public ReadOnly Property ReportObject_CreateReport() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0A6FBDFB-AB21-11D2-926E-080009F90551}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' First entry that uses a subtype. Setting Value to a GUID followed by ":1" makes the UID
    ''' carry that GUID with SubType 1, so this property and PageLayout_AddVertex below point at one
    ''' class and differ only in the subtype.
    ''' </summary>
    Public ReadOnly Property PageLayout_DeleteVertex() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0C0909F2-78D2-11D2-A2D3-080009B6F22B}:1"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Same GUID as PageLayout_DeleteVertex with ":2", so the subtype is 2. Swapping the suffixes
    ''' would swap which command each property names.
    ''' </summary>
    Public ReadOnly Property PageLayout_AddVertex() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0C0909F2-78D2-11D2-A2D3-080009B6F22B}:2"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' This Back/Forward pair uses two adjacent GUIDs (…301 and …302) rather than one GUID with
    ''' subtypes. Either scheme yields distinct UIDs.
    ''' </summary>
    Public ReadOnly Property LayoutTools_ZoomPageToLastExtentBack() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0C56F301-410B-11D2-A2AA-080009B6F22B}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property LayoutTools_ZoomPageToLastExtentForward() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0C56F302-410B-11D2-A2AA-080009B6F22B}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' A plain GUID with no suffix, so the UID carries no subtype.
    ''' </summary>
    Public ReadOnly Property Tools_RefreshView() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{0D6B0B06-23BB-11D4-9FF2-00C04F6BC78E}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Three Tools_ properties share this GUID with subtypes 1, 2 and 3. Within a shared GUID,
    ''' entries are listed by subtype number, not by name.
    ''' </summary>
    Public ReadOnly Property Tools_StyleReferences() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{10F9032E-EBDE-11D2-AB0D-000000000000}:1"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Tools_StyleManager() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{10F9032E-EBDE-11D2-AB0D-000000000000}:2"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Subtype 3 closes this shared-GUID group. A further command of the same class would take ":4"
    ''' and go after this entry.
    ''' </summary>
    Public ReadOnly Property Tools_ExportMapStyles() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{10F9032E-EBDE-11D2-AB0D-000000000000}:3"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Its first group 111ACB08 sorts before 119591DB (the File_ group) because A precedes 9 at the
    ''' fourth character in this ordering of the GUID text.
    ''' </summary>
    Public ReadOnly Property Editor_Connect() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{111ACB08-D71E-11D2-9F3E-00C04F6BDD84}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Start of thirteen File_ properties that share one GUID and carry subtypes 1 through 13 in
    ''' order. For example, File_SaveAs is this GUID with ":4", so its SubType is 4.
    ''' </summary>
    Public ReadOnly Property File_New() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:1"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_Open() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:2"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_Save() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:3"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_SaveAs() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:4"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_PageSetup() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:5"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_PrintPreview() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:6"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_Print() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:7"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_Properties() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:8"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_Export() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:9"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' The digits after the colon are read as one number, so ":10" gives subtype 10 rather than
    ''' subtype 1 followed by a stray character. The list continues by number (9, 10, 11), not by
    ''' text order.
    ''' </summary>
    Public ReadOnly Property File_Exit() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:10"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_Update() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:11"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property File_SaveCopyAs() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:12"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Subtype 13 is the highest in the File_ group. Keep each suffix unique within a shared GUID,
    ''' because two properties with the same GUID and number would be the same identifier.
    ''' </summary>
    Public ReadOnly Property File_ExitAndReturn() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:13"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Separate from UtilityNetworkAnalysis_EdgeFlag. Only the first group differs (11B02B2F
    ''' against 0768070F) while the last three groups match.
    ''' </summary>
    Public ReadOnly Property UtilityNetworkAnalysis_JunctionFlag() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{11B02B2F-D8E7-11D2-9F4F-00C04F6BDF0E}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' The PageLayout_New… drawing entries are not adjacent. This polygon entry, NewEllipse and
    ''' NewText are placed by their unrelated GUIDs.
    ''' </summary>
    Public ReadOnly Property PageLayout_NewPolygon() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{12957C21-F327-11D0-83A5-080009B996CC}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Two-entry subtype group: Tools_Macros is subtype 1 and Tools_VBIDE is subtype 2 of the same
    ''' GUID.
    ''' </summary>
    Public ReadOnly Property Tools_Macros() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{12FA7CAF-07AA-11D2-8D22-080009EE4E51}:1"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Tools_VBIDE() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{12FA7CAF-07AA-11D2-8D22-080009EE4E51}:2"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Map_DefaultSymbolProperties() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{14B5EEDA-D906-11D3-9FF5-00C04F6BC8DD}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Edit_SelectAll and Edit_Clear are adjacent here only because 161496AD and 16CD71E5 are
    ''' adjacent in sort order. Their GUIDs share nothing else.
    ''' </summary>
    Public ReadOnly Property Edit_SelectAll() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{161496AD-AC99-11D2-87F8-0000F8751720}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Edit_Clear() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{16CD71E5-98C3-11D1-873B-0000F8751720}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Label_ConvertCoverageAnnotation() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{1884822D-DE52-11D2-9F4C-00C04F6BC78E}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Start of eleven Layer_ properties on one GUID with subtypes 1 to 11. For example,
    ''' Layer_Properties is ":9". Changing an entry's number changes which command the UID
    ''' identifies.
    ''' </summary>
    Public ReadOnly Property Layer_MoveToTop() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:1"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Layer_MoveToBottom() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:2"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Layer_Remove() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:3"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Layer_ClearScales() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:4"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Layer_MinimumScale() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:5"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Layer_MaximumScale() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:6"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Layer_ContextZoomTo() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:7"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Layer_ContextSaveToFile() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:8"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Layer_Properties() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:9"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Subtype 10 follows 9 numerically, as in the File_ group, even though "10" sorts before "9"
    ''' as text.
    ''' </summary>
    Public ReadOnly Property Layer_Copy() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:10"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Subtype 11 is the last in the Layer_ group. The next property switches to a new GUID.
    ''' </summary>
    Public ReadOnly Property Layer_Group() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{18DF94D9-0F8A-11D2-94B1-080009EEBECB}:11"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' This name has no category prefix, unlike most entries. It is still placed only by its GUID
    ''' text, 1D6804ED.
    ''' </summary>
    Public ReadOnly Property DimensionStyles() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{1D6804ED-E984-11D3-9F79-00C04F6BDDD9}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property UtilityNetworkAnalysis_Options() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{200F453D-0197-11D3-9F7D-00C04F6BDF0E}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property PageLayout_NewText() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{204034D4-F6EA-11D0-83AD-080009B996CC}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Placed by its own GUID near 20E5982F, far from the other PanZoom_ entries, which is why a
    ''' search by prefix finds it only here.
    ''' </summary>
    Public ReadOnly Property PanZoom_ClearMapRotation() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{20E5982F-2BC9-47ED-9A39-73375DE3DF31}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Analysis_CellStatistics() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{21B30E7A-1C9B-490C-B9D8-A5EE1EFCEF32}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' A plain GUID without subtype. Despite the name prefix, it is not grouped with
    ''' Editor_ShowCache or Editor_Connect.
    ''' </summary>
    Public ReadOnly Property Editor_CopyParallel() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{26032FF0-0F84-11D2-84A6-0000F875B9C6}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' This entry and Tools_MoveToVertex differ only in the last digit of the first group (…412 and
    ''' …413). As with the sketch pair, a single wrong digit would select the other command without
    ''' any error.
    ''' </summary>
    Public ReadOnly Property Tools_MoveVertex() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{26700412-2838-11D3-9F37-00C04F6BC979}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property Tools_MoveToVertex() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{26700413-2838-11D3-9F37-00C04F6BC979}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Third entry that shares the last three groups with UtilityNetworkAnalysis_EdgeFlag and
    ''' JunctionFlag, each with its own first group.
    ''' </summary>
    Public ReadOnly Property UtilityNetworkAnalysis_JunctionBarrier() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{26C85979-D8E7-11D2-9F4F-00C04F6BDF0E}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Single Versioning_ entry, positioned by 2818B7C1 between 26C85979 and 28BADA1A.
    ''' </summary>
    Public ReadOnly Property Versioning_VersionManager() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{2818B7C1-E9D2-11D1-8490-0000F875B9C6}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' The first DAnalyst_ entry stands apart from the later run because its first group, 28BADA1A,
    ''' sorts before 29223B07 and 297E283B.
    ''' </summary>
    Public ReadOnly Property DAnalyst_Contour() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{28BADA1A-8DAC-11D4-A10F-00508BD60CB9}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' ChangeLayout and ObjectLoaderWizard have no prefix and sit between the two DAnalyst_ parts
    ''' only because of their GUIDs.
    ''' </summary>
    Public ReadOnly Property ChangeLayout() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{29223B07-D8FC-11D3-9305-00600802E603}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property ObjectLoaderWizard() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{297E283B-152F-11D3-9F97-00C04F6BDF0E}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Start of seven DAnalyst_ properties whose first groups run from 2AD7EAEB to 2AD7EAF1 with
    ''' the same remaining groups. After EAEF the next value is EAF0, so hex counting, not decimal,
    ''' fixes their order.
    ''' </summary>
    Public ReadOnly Property DAnalyst_TinBuilder() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{2AD7EAEB-98A5-11D4-A10F-00508BD60CB9}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property DAnalyst_AddToTin() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{2AD7EAEC-98A5-11D4-A10F-00508BD60CB9}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property DAnalyst_NaturalNeighbor() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{2AD7EAED-98A5-11D4-A10F-00508BD60CB9}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property DAnalyst_AreaVolume() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{2AD7EAEE-98A5-11D4-A10F-00508BD60CB9}"
            Return uidValue
        End Get
    End Property
    Public ReadOnly Property DAnalyst_FeaturesToD() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{2AD7EAEF-98A5-11D4-A10F-00508BD60CB9}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' EAF0 follows EAEF in the hex sequence, so this entry stays after DAnalyst_FeaturesToD.
    ''' </summary>
    Public ReadOnly Property DAnalyst_RasterToTin() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{2AD7EAF0-98A5-11D4-A10F-00508BD60CB9}"
            Return uidValue
        End Get
    End Property
    ''' <summary>
    ''' Highest GUID in this module at 2AD7EAF1. An identifier with a larger first group belongs
    ''' after this entry.
    ''' </summary>
    Public ReadOnly Property DAnalyst_TinToRaster() As ESRI.ArcGIS.esriSystem.UID
        Get
            Dim uidValue As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            uidValue.Value = "{2AD7EAF1-98A5-11D4-A10F-00508BD60CB9}"
            Return uidValue
        End Get
    End Property
End Module
