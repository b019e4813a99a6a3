' Shared helpers for an ArcMap extension that prepares road and culvert feature classes, queries
' their features, edits geometry and fills Windows Forms controls from the map. CreateRSAFields
' adds the working fields through AddNonExistingField, and GetFieldIndexes later reads their
' positions back, so it should run after the fields exist or it will return -1 entries. The query
' helpers share one pattern: build an attribute, point or envelope filter, open a non-recycling
' cursor, then take the first feature or collect every feature into an array. The layer combo box
' helpers store each entry's map layer index as item data so callers can get back to the layer.
' The module-level feature cache must be assigned before FillCache uses it.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module Util

    ''' <summary>
    ''' Cache that FillCache initializes around a point and then fills; it must already hold a
    ''' FeatureCache instance when FillCache runs.
    ''' </summary>
    Private m_FeatureCache As IFeatureCache
    Private m_bSetNewFeatureCache As Boolean
    Private m_FeatureClass As IFeatureClass
    Private m_CacheFilled As Boolean

    'Request by ArcGIS should register the custom editor snap agent
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Sub Reg(ByVal regKey As String)
        ' Registers the class in the ArcGIS snap agent component category when the assembly is
        ' registered for COM, so the editor can offer it.
        ESRI.ArcGIS.Utility.CATIDs.SnapAgents.Register(regKey)
    End Sub

    'Request by ArcGIS should un-register the custom editor snap agent
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Sub Unreg(ByVal regKey As String)
        ' Removes the same category entry when the assembly is unregistered.
        ESRI.ArcGIS.Utility.CATIDs.SnapAgents.Unregister(regKey)
    End Sub
    ''' <summary>
    ''' The where clause is built as "field = value" with no quotes, so the field must be numeric;
    ''' for example "RSAID" and 42 give "RSAID = 42". Nothing is returned when no feature matches.
    ''' </summary>
    Public Function FindOneFeature(ByVal pFeatClass As IFeatureClass, ByRef lFName As String, ByRef lValue As Integer) As IFeature
        'return the first feature found with the value
        Dim pQueryFilter As IQueryFilter
        Dim pFeatCur As IFeatureCursor
        pQueryFilter = New QueryFilter
        pQueryFilter.WhereClause = lFName & " = " & CStr(lValue)
        pFeatCur = pFeatClass.Search(pQueryFilter, False)
        FindOneFeature = pFeatCur.NextFeature
        pQueryFilter = Nothing
        pFeatCur = Nothing
    End Function
    Public Function CreateRSAFields(ByRef pRoadClass As IFeatureClass, ByRef pCulvClass As IFeatureClass) As Boolean
        ' On any failure a message box is shown and the function returns False; fields added
        ' before the failure stay in place.
        On Error GoTo Herr
        Dim pField As IField
        ' One field object is reused: its name and type are changed between calls. The road class
        ' gets RSAID, FROMPT, TOPT, PAR1, PAR2, PAR3, CHILD and CULV as integers plus SEDPROD as
        ' double; the culvert class gets RSAID and REMCD as integers plus DELPOT and SED as
        ' doubles.
        pField = New Field
        Dim pFieldEdit As IFieldEdit
        pFieldEdit = pField
        With pFieldEdit
            .Name = "RSAID"
            .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
            AddNonExistingField(pField, pRoadClass)
            AddNonExistingField(pField, pCulvClass)
            .Name = "FROMPT"
            AddNonExistingField(pField, pRoadClass)
            .Name = "TOPT"
            AddNonExistingField(pField, pRoadClass)
            .Name = "PAR1"
            AddNonExistingField(pField, pRoadClass)
            .Name = "PAR2"
            AddNonExistingField(pField, pRoadClass)
            .Name = "PAR3"
            AddNonExistingField(pField, pRoadClass)
            .Name = "CHILD"
            AddNonExistingField(pField, pRoadClass)
            .Name = "CULV"
            AddNonExistingField(pField, pRoadClass)

            .Name = "REMCD"
            AddNonExistingField(pField, pCulvClass)

            ' The type switches to double only here, so every field added after this point is a
            ' double and every one before it is an integer.
            .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
            .Name = "SEDPROD"
            AddNonExistingField(pField, pRoadClass)
            .Name = "DELPOT"
            AddNonExistingField(pField, pCulvClass)
            .Name = "SED"
            AddNonExistingField(pField, pCulvClass)

        End With
        Return True

Herr:
        MsgBox("if editor is on please turn off first")
    End Function
    ''' <summary>
    ''' When a field with the same name already exists it is deleted before being added again, so
    ''' any values already stored in it are discarded; otherwise the field is simply added.
    ''' </summary>
    Public Sub AddNonExistingField(ByRef pNewField As IField, ByRef pFeatureClass As IFeatureClass)
        Dim lIndex As Integer
        Dim pTestField As IField
        lIndex = pFeatureClass.FindField(pNewField.Name)
        If lIndex > -1 Then
            pTestField = pFeatureClass.Fields.Field(lIndex)
            pFeatureClass.DeleteField(pTestField)
        End If
        pFeatureClass.AddField(pNewField)
    End Sub
    Public Function GetFieldIndexes(ByRef pFeatClass As IFeatureClass, ByRef sType As String) As Integer()
        'returns the list of indexes for a roud feature class or a culvert feature class


        Dim lArr() As Integer
        ' The compare is case-insensitive, so "Road" or "CULVERT" also match. For any other sType
        ' the array is never allocated and Nothing is returned.
        If StrComp(sType, "road", CompareMethod.Text) = 0 Then
            ' Road layout: index 0 RSAID, 1 ZFROM, 2 ZTO, 3 FROMPT, 4 TOPT, 5 to 7 PAR1 to PAR3, 8
            ' CHILD, 9 CULV, 10 SEDPROD. ZFROM and ZTO are not created by CreateRSAFields, so
            ' their entries are -1 unless the class already has them.
            ReDim lArr(10)
            lArr(0) = pFeatClass.FindField("RSAID")
            lArr(1) = pFeatClass.FindField("ZFROM")
            lArr(2) = pFeatClass.FindField("ZTO")
            lArr(3) = pFeatClass.FindField("FROMPT")
            lArr(4) = pFeatClass.FindField("TOPT")
            lArr(5) = pFeatClass.FindField("PAR1")
            lArr(6) = pFeatClass.FindField("PAR2")
            lArr(7) = pFeatClass.FindField("PAR3")
            lArr(8) = pFeatClass.FindField("CHILD")
            lArr(9) = pFeatClass.FindField("CULV")
            lArr(10) = pFeatClass.FindField("SEDPROD")
        ElseIf StrComp(sType, "culvert", CompareMethod.Text) = 0 Then
            ' Culvert layout: index 0 RSAID, 1 REMCD, 2 DELPOT, 3 SED.
            ReDim lArr(3)
            lArr(0) = pFeatClass.FindField("RSAID")

            lArr(1) = pFeatClass.FindField("REMCD")
            lArr(2) = pFeatClass.FindField("DELPOT")
            lArr(3) = pFeatClass.FindField("SED")
        End If
        Return lArr
    End Function
    Public Function GetCellValue(ByRef pRasterLayer As IRasterLayer, ByRef pPoint As IPoint) As String
        Dim pPointTmp As IPoint, pArray As IArray
        Dim pIdentify As IIdentify
        Dim pRasterIObj As IRasterIdentifyObj

        ' Only the X and Y of the input point are copied into a new point, and that point is
        ' passed to Identify.
        pPointTmp = New Point
        pPointTmp.X = pPoint.X
        pPointTmp.Y = pPoint.Y

        pIdentify = pRasterLayer
        pArray = pIdentify.Identify(pPointTmp)
        If Not pArray Is Nothing Then
            ' The name of the first identify result is returned as the cell value; "NoData" is
            ' returned when Identify gives back no array.
            pRasterIObj = pArray.Element(0)
            GetCellValue = pRasterIObj.Name
        Else
            GetCellValue = "NoData"
        End If
        pPointTmp = Nothing
        pArray = Nothing
        pIdentify = Nothing
        pRasterIObj = Nothing
    End Function
    ''' <summary>
    ''' pOutputLines must already have slots 0 and 1. Slot 0 receives the part from the start to the
    ''' split and slot 1 the rest; for a line of length 100 split 30 units along, the pieces run 0
    ''' to 30 and 30 to 100.
    ''' </summary>
    Public Function CutPolylineAtPoint(ByRef pInputLine As IPolyline, ByRef pSplitPoint As IPoint, ByRef pOutputLines() As IPolyline)
        Dim hitDistance As Double, hitPoint As IPoint = Nothing
        Dim distanceFromCurve As Double
        Dim rightside As Boolean = False

        ' A split point that lies off the line is projected to its nearest point on the line. With
        ' asRatio False, hitDistance is in map units along the line, which matches the False
        ' passed to GetSubcurve.
        pInputLine.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pSplitPoint, False, hitPoint, hitDistance, distanceFromCurve, rightside)

        pInputLine.GetSubcurve(0, hitDistance, False, pOutputLines(0))
        pInputLine.GetSubcurve(hitDistance, pInputLine.Length, False, pOutputLines(1))
        hitPoint = Nothing
    End Function
    ''' <summary>
    ''' Worked example: values 3, null and 7 give 7.
    ''' </summary>
    Public Function GetMaxValue(ByRef pFClass As IFeatureClass, ByRef lIdx As Integer) As Integer
        Dim pFCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim iValue As Integer
        Dim lMaxValue As Integer
        pFCursor = pFClass.Search(Nothing, False)
        ' Null values are skipped. Integer.MinValue is returned when the class has no features or
        ' only nulls. GetMaxOfFields turns that value into 0.
        lMaxValue = Integer.MinValue
        pFeat = pFCursor.NextFeature
        While Not pFeat Is Nothing
            If Not IsDBNull(pFeat.Value(lIdx)) Then
                iValue = pFeat.Value(lIdx)
                If iValue > lMaxValue Then lMaxValue = iValue
            End If
            pFeat = pFCursor.NextFeature
        End While
        GetMaxValue = lMaxValue
        pFCursor = Nothing
        pFeat = Nothing
    End Function

    ''' <summary>
    ''' Takes the larger of the two fields' maxima after mapping the "no values" result to 0; for
    ''' example, maxima of 12 and 15 give 15, and a class with no features gives 0.
    ''' </summary>
    Public Function GetMaxOfFields(ByRef pFClass As IFeatureClass, ByRef lIdx1 As Integer, ByRef lIdx2 As Integer) As Integer
        Dim lMaxValue1 As Integer
        Dim lMaxValue2 As Integer
        Dim lMaxValue As Integer
        lMaxValue1 = GetMaxValue(pFClass, lIdx1)
        If lMaxValue1 = Integer.MinValue Then lMaxValue1 = 0
        Debug.WriteLine("max FP id is" & CStr(lMaxValue1))
        lMaxValue2 = GetMaxValue(pFClass, lIdx2)
        If lMaxValue2 = Integer.MinValue Then lMaxValue2 = 0
        Debug.WriteLine("max TP id is" & CStr(lMaxValue2))


        If lMaxValue1 >= lMaxValue2 Then
            lMaxValue = lMaxValue1
        Else
            lMaxValue = lMaxValue2
        End If
        Debug.WriteLine("max point id is " & CStr(lMaxValue))
        GetMaxOfFields = lMaxValue
    End Function
    Public Sub MovePointFeatToSnapLocation(ByRef pPointFeat As IFeature, ByRef pSnapAgent As ISnapAgent, ByRef tolerance As Double)

    End Sub
    ''' <summary>
    ''' The parameters shadow the module fields of the same names and are ByRef, so whatever
    ''' variables the caller passes are set, not the module fields themselves.
    ''' </summary>
    Private Sub SetNewFeatureCache(ByRef m_FeatureCache As IFeatureCache, ByRef m_bSetNewFeatureCache As Boolean)
        m_FeatureCache = New FeatureCache
        m_bSetNewFeatureCache = True

    End Sub
    Private Sub FillCache(ByRef FClass As IFeatureClass, ByRef pPoint As IPoint, ByVal Distance As Double)

        ' Initialize must run before AddFeatures so the cache covers the area within Distance of
        ' pPoint before the class's features are loaded into it.
        m_FeatureCache.Initialize(pPoint, Distance)
        m_FeatureCache.AddFeatures(FClass)

    End Sub
    Public Function ComparePointLocations(ByRef pPoint1 As IPoint, ByRef pPoint2 As IPoint) As Boolean
        ' Each axis is tested separately, so points count as equal inside a square of half-width
        ' 1e-9; for example (1, 1) and (1.0000000005, 1) are equal, while (1, 1) and (1.000000002,
        ' 1) are not.
        Dim tolerance As Double = 0.000000001

        If (Math.Abs(pPoint1.X - pPoint2.X) <= tolerance And Math.Abs(pPoint1.Y - pPoint2.Y) <= tolerance) Then
            ComparePointLocations = True
        Else
            ComparePointLocations = False
        End If

    End Function
    Public Function VerifyName(ByRef pLayer As ILayer) As String
        ' if the layer does not has a name then return a blank else return the name

        If pLayer Is Nothing Then
            VerifyName = ""
        Else
            VerifyName = pLayer.Name
        End If


    End Function
    ''' <summary>
    ''' Only the top-level layers of the focus map are checked, and the first exact match wins. The
    ''' match is case-sensitive, and pLayer is set to Nothing when no layer matches.
    ''' </summary>
    Public Function ExistsLayer(ByRef sName As String, ByRef pLayer As ILayer, ByRef pDoc As IMxDocument) As Boolean
        ' if name exists in the ToC returns true and copies the pLayer the reference of that layer
        Dim j As Short
        For j = 0 To pDoc.FocusMap.LayerCount - 1
            If StrComp(sName, pDoc.FocusMap.Layer(j).Name) = 0 Then  'compare the strings directly
                pLayer = pDoc.FocusMap.Layer(j)
                ExistsLayer = True
                Exit Function
            End If
        Next j
        pLayer = Nothing
        ExistsLayer = False
    End Function
    Public Sub AddRasterLayerToComboBox(ByRef cboBox As System.Windows.Forms.ComboBox, ByRef pMap As IMap)
        Dim pLayer As ILayer
        Dim j As Integer
        Dim iLayerCount As Short
        On Error GoTo Herr

        cboBox.Items.Clear()

        ' With no layers the items are still cleared but Enabled is left unchanged.
        iLayerCount = pMap.LayerCount

        'ensure there is something to do if not return
        If iLayerCount <= 0 Then
            Exit Sub
        Else
            cboBox.Enabled = True
        End If

        ' Loop through the layers in the table of contents.
        For j = 0 To iLayerCount - 1
            pLayer = pMap.Layer(j)
            If TypeOf pLayer Is IRasterLayer Then
                'Add the layer name and index to the combobox and area
                cboBox.Items.Add(pLayer.Name)
                ' The item data holds the layer's position in the map rather than its position in
                ' the list, because non-raster layers are skipped and the two numbers differ.
                VB6.SetItemData(cboBox, cboBox.Items.Count - 1, j)
            End If

        Next j

        'set index back to  first one

        If cboBox.Items.Count > 0 Then
            cboBox.SelectedIndex = 0
            ' The item data of the first entry is used to look up the layer, so the displayed text
            ' is that raster layer's name.
            cboBox.Text = pMap.Layer(VB6.GetItemData(cboBox, 0)).Name
        End If

        'handle on error
        Exit Sub
Herr:
        MsgBox("Add Raster Layer to ComboBox:" & Err.Description)
    End Sub
    Public Sub AddFeatureLayerToComboBox(ByRef cboBox As System.Windows.Forms.ComboBox, ByRef pMap As IMap)
        Dim pLayer As ILayer
        Dim j As Integer
        Dim iLayerCount As Short
        On Error GoTo Herr

        cboBox.Items.Clear()

        iLayerCount = pMap.LayerCount

        'ensure there is something to do if not return
        If iLayerCount <= 0 Then
            Exit Sub
        Else
            cboBox.Enabled = True
        End If

        ' Loop through the layers in the table of contents.
        For j = 0 To iLayerCount - 1
            pLayer = pMap.Layer(j)
            If TypeOf pLayer Is IFeatureLayer Then
                'Add the layer name and index to the combobox and area
                cboBox.Items.Add(pLayer.Name)
                ' As in the raster version, the map index is kept because entries for layers of
                ' other types are skipped.
                VB6.SetItemData(cboBox, cboBox.Items.Count - 1, j)
            End If

        Next j

        'set index back to  first one

        If cboBox.Items.Count > 0 Then
            cboBox.SelectedIndex = 0
            cboBox.Text = pMap.Layer(VB6.GetItemData(cboBox, 0)).Name
        End If

        'handle on error
        Exit Sub
Herr:
        MsgBox("Add Feature Layer to ComboBox:" & Err.Description)
    End Sub
    Public Function AddInputFromGxBrowser(ByRef cboInput As System.Windows.Forms.ComboBox, ByRef frm As System.Windows.Forms.Form, ByRef FilterRaster As Boolean) As ESRI.ArcGIS.Geodatabase.IDataset
        On Error GoTo Herr
        Dim pGxDialog As ESRI.ArcGIS.CatalogUI.IGxDialog
        Dim pEnumGXObject As ESRI.ArcGIS.Catalog.IEnumGxObject
        Dim pGxObjectFilter As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Dim pGxDataset As ESRI.ArcGIS.Catalog.IGxDataset
        Dim pGxObject As ESRI.ArcGIS.Catalog.IGxObject
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset

        'Open the dialog, specifying the filter and
        'dialog title.
        pGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
        ' FilterRaster picks whether the dialog lists raster datasets or feature classes.
        If FilterRaster Then
            pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterRasterDatasets
        Else
            pGxObjectFilter = New ESRI.ArcGIS.Catalog.GxFilterFeatureClasses
        End If
        pGxDialog.ObjectFilter = pGxObjectFilter
        pGxDialog.Title = "Select Dataset"

        ' Only the first selected object is used. Nothing is returned if the dialog is cancelled
        ' or an error occurs, because pDataset is never assigned.
        If pGxDialog.DoModalOpen(frm.Handle.ToInt32, pEnumGXObject) Then
            pGxObject = pEnumGXObject.Next
            pGxDataset = pGxObject
            pDataset = pGxDataset.Dataset
            cboInput.Items.Clear()
            cboInput.Items.Add(pDataset.Name)
            ' An item data value of -1 marks an entry that came from the browser rather than from
            ' a map layer index, unlike the entries written by the layer combo box helpers.
            VB6.SetItemData(cboInput, cboInput.Items.Count - 1, -1)
            cboInput.SelectedIndex = 0
        End If
        AddInputFromGxBrowser = pDataset
        pGxObject = Nothing
        pGxDialog = Nothing
        Exit Function
Herr:
        MsgBox("AddInputfromBrowser:" & Err.Description)

    End Function
    Public Function FindFeatureXPoint(ByRef pFeatClass As IFeatureClass, ByRef pPoint As IPoint) As IFeature
        'OBS only point feature class are handed at the moment
        Dim pSpatialFilter As ISpatialFilter
        Dim pFeatCur As IFeatureCursor
        pSpatialFilter = New SpatialFilter
        ' Returns the first feature whose geometry intersects the point, or Nothing when none
        ' does.
        pSpatialFilter.Geometry = pPoint
        pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        pFeatCur = pFeatClass.Search(pSpatialFilter, False)
        FindFeatureXPoint = pFeatCur.NextFeature
        pFeatCur = Nothing
        pSpatialFilter = Nothing
    End Function
    Public Sub CopyAllAtributes(ByRef pOriginal As IFeature, ByRef pCopy As IFeature)
        Dim pFileds As IFields
        Dim i As Short
        Dim lIndex As Integer

        pFileds = pOriginal.Fields
        ' Field positions found on pOriginal are used directly on pCopy, so both features must
        ' share the same field layout. Store is called after each field is written.
        For i = 0 To pFileds.FieldCount - 1
            If pFileds.Field(i).Editable = True Then
                lIndex = pFileds.FindField(pFileds.Field(i).Name)
                pCopy.Value(lIndex) = pOriginal.Value(lIndex)
                pCopy.Store()
            End If
        Next i

    End Sub
    Public Sub CopyAllNonRSAtributes(ByRef pOriginal As IFeature, ByRef pCopy As IFeature, ByRef lRSAIndexes() As Integer, ByRef shapeName As String)
        'copies all the fields except RSA fields and GISID in the lRSAIndexes and the Shape field
        Dim pFileds As IFields
        Dim i As Short
        Dim lIndex As Integer

        pFileds = pOriginal.Fields
        For i = 0 To pFileds.FieldCount - 1
            ' Skips any field whose position appears in lRSAIndexes and the field whose name
            ' exactly matches shapeName, case-sensitively; for example, passing the culvert array
            ' from GetFieldIndexes leaves RSAID, REMCD, DELPOT and SED untouched.
            If Not IsInArray(i, lRSAIndexes) And Not (StrComp(pFileds.Field(i).Name, shapeName) = 0) Then
                If pFileds.Field(i).Editable = True Then
                    lIndex = pFileds.FindField(pFileds.Field(i).Name)
                    pCopy.Value(lIndex) = pOriginal.Value(lIndex)
                    pCopy.Store()
                End If

            End If
        Next i

    End Sub

    ''' <summary>
    ''' Linear scan over the whole array; returns True on the first element equal to lValue.
    ''' </summary>
    Private Function IsInArray(ByRef lValue As Short, ByRef lComp() As Integer) As Boolean
        Dim i As Short
        For i = LBound(lComp) To UBound(lComp)
            If lComp(i) = lValue Then IsInArray = True : Exit Function
        Next i
        IsInArray = False

    End Function
    Public Function FindAllFeaturesXPoint(ByRef pFeatClass As IFeatureClass, ByRef pPoint As IPoint) As IFeature()
        'OBS only point feature class are handed at the moment
        On Error GoTo Herr

        Dim pSpatialFilter As ISpatialFilter
        Dim pFeatCur As IFeatureCursor
        Dim pFeatures() As IFeature
        Dim pFeat As IFeature
        Dim iIdx As Short
242:    pSpatialFilter = New SpatialFilter
243:    pSpatialFilter.Geometry = pPoint
244:    pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
245:    pFeatCur = pFeatClass.Search(pSpatialFilter, False)
247:    ReDim pFeatures(0)
        ' Slot 0 always holds the first cursor result, so when nothing intersects the point the
        ' result is a one-element array containing Nothing rather than an empty array. Each
        ' further feature grows the array by one.
        iIdx = 0
248:    pFeat = pFeatCur.NextFeature
249:    pFeatures(0) = pFeat
250:    pFeat = pFeatCur.NextFeature

251:    While Not pFeat Is Nothing
            '    <-- Redim the array to pFeature after it's global dimension
252:        ReDim Preserve pFeatures(iIdx + 1)
253:        pFeatures(iIdx + 1) = pFeat
            pFeat = Nothing
            iIdx = iIdx + 1
254:        pFeat = pFeatCur.NextFeature
        End While
256:    FindAllFeaturesXPoint = pFeatures
        'cleanup the memory used
257:    pFeatCur = Nothing
258:    pSpatialFilter = Nothing
259:    Exit Function
Herr:
        ' On any error a message box is shown and the function returns Nothing.
        MsgBox("error in find all features x point " & ErrorHandling.GetErrorLineNumberString(Erl()) & CStr(Err.Number))
    End Function
    Public Function FindAllFeaturesNearPoint(ByRef pFeatureClass As IFeatureClass, ByRef pPoint As IPoint, ByRef dtolerance As Double) As IFeature()
        Dim pFeatures() As IFeature
        Dim pFeature As IFeature
        Dim pFeatureCursor As IFeatureCursor
        Dim pSpatialFilter As ISpatialFilter
        Dim pQueryEnvelope As IEnvelope
        Dim i As Short
        On Error GoTo Herr

        ' The point's envelope has zero size. Expanding it by 1 unit on each side makes a 2 by 2
        ' box, and scaling that by dtolerance gives a half-width of dtolerance; for example, a
        ' dtolerance of 5 gives a 10 by 10 search box centred on the point.
        pQueryEnvelope = pPoint.Envelope

        ' Slightly enlarge the envelope, because when a point lies on the envelope
        ' The spatial relation is 'overlap' rather than 'contains'
        pQueryEnvelope.Expand(1, 1, False)
        pQueryEnvelope.Expand(dtolerance, dtolerance, True)
        ' Create a spatial filter to find all features within the envelope
        pSpatialFilter = New SpatialFilter
        pSpatialFilter.Geometry = pQueryEnvelope
        pSpatialFilter.SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelIntersects
        pFeatureCursor = pFeatureClass.Search(pSpatialFilter, False)
        ' As in FindAllFeaturesXPoint, slot 0 holds Nothing when no feature lies in the box, and
        ' later features each extend the array by one.
        ReDim pFeatures(0)
        pFeature = pFeatureCursor.NextFeature
        pFeatures(0) = pFeature
        pFeature = pFeatureCursor.NextFeature
        While Not pFeature Is Nothing
            '    <-- Redim the array to pFeature after it's global dimension
            ReDim Preserve pFeatures(i + 1)
            pFeatures(i + 1) = pFeature
            pFeature = Nothing
            i = i + 1
            pFeature = pFeatureCursor.NextFeature
        End While
        FindAllFeaturesNearPoint = pFeatures
        'cleanup the memory used
        pFeatureCursor = Nothing
        pSpatialFilter = Nothing
        pQueryEnvelope = Nothing

        Exit Function
Herr:
        MsgBox("error in find all features near point " & Err.Description & " " & CStr(Err.Number))
    End Function
    Public Function MergePolylines(ByRef pBase As IPolyline, ByRef pAppendice As IPolyline) As IPolyline
        Dim pTopoOp As ITopologicalOperator
        pTopoOp = pBase
        ' Returns the union of the two polylines as a new geometry; neither input is changed.
        MergePolylines = pTopoOp.Union(pAppendice)
    End Function
    Public Function FindFeatureNearPoint(ByRef pFeatClass As IFeatureClass, ByRef pPoint As IPoint, ByRef dtolerance As Double) As IFeature
        Dim pFeatCur As IFeatureCursor
        Dim pQueryEnvelope As IEnvelope
        ' Uses the same box as FindAllFeaturesNearPoint but returns only the first feature from
        ' the cursor, which is not chosen by distance, so it is not necessarily the nearest. It
        ' returns Nothing when the box is empty.
        pQueryEnvelope = pPoint.Envelope
        pQueryEnvelope.Expand(1, 1, False)
        pQueryEnvelope.Expand(dtolerance, dtolerance, True)
        Dim pSpatialFilter As ISpatialFilter
        pSpatialFilter = New SpatialFilter
        pSpatialFilter.Geometry = pQueryEnvelope
        pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
        pFeatCur = pFeatClass.Search(pSpatialFilter, False)
        FindFeatureNearPoint = pFeatCur.NextFeature
        pFeatCur = Nothing
        pSpatialFilter = Nothing
        pQueryEnvelope = Nothing
    End Function
    Public Function IsFieldMissing(ByRef pFClass As IFeatureClass, ByRef sName As String) As Boolean
        'returns false if the field is found in the table
        Dim pFields As IFields
        Dim j As Short
        ' A Nothing feature class counts as missing and returns True. Names are compared
        ' case-sensitively.
        If Not pFClass Is Nothing Then
            pFields = pFClass.Fields
            For j = 0 To pFields.FieldCount - 1
                If StrComp(sName, pFields.Field(j).Name) = 0 Then
                    IsFieldMissing = False
                    Exit Function
                End If
            Next j
            pFields = Nothing
        End If
        IsFieldMissing = True
    End Function
    Public Function AddField(ByRef pFClass As IFeatureClass, ByRef sName As String, ByRef fType As ESRI.ArcGIS.Geodatabase.esriFieldType) As Boolean
        Dim pFieldEdit As IFieldEdit
        On Error GoTo Herr

        ' Only the name and type are set. An existing field with the same name is not checked for,
        ' so a clash ends in the error branch with a return value of False.
        pFieldEdit = New Field
        With pFieldEdit
            .Name = sName
            .Type = fType
        End With
        pFClass.AddField(pFieldEdit)
        AddField = True
        Exit Function
Herr:
        AddField = False
        MsgBox("error in Util.AddField " & CStr(Err.Number))
    End Function
    ''' <summary>
    ''' Worked example: values 2.5, null and 4 give a sum of 6.5.
    ''' </summary>
    Public Function SumValuesOnField(ByRef pFClass As IFeatureClass, ByRef lFIndex As Integer) As Double
        Dim pFCursor As IFeatureCursor
        Dim pFeat As IFeature
        Dim dSum As Double
        pFCursor = pFClass.Search(Nothing, False)
        pFeat = pFCursor.NextFeature

        ' An empty class gives a sum of 0; null values are skipped.
        While Not pFeat Is Nothing
            If Not IsDBNull(pFeat.Value(lFIndex)) Then dSum = dSum + pFeat.Value(lFIndex)
            pFeat = pFCursor.NextFeature
        End While
        SumValuesOnField = dSum
        pFCursor = Nothing
        pFeat = Nothing
    End Function
    Public Sub BreakPolyIntoPolySegments(ByRef pInPoly As IPolyline, ByRef pGeoColl As IGeometryCollection)
        On Error GoTo Herr
        Dim i As Short
        Dim pCurPol As IPolyline
        Dim pPolColl As IGeometryCollection

        Dim pInGeoColl As IGeometryCollection
        pInGeoColl = pInPoly
        'cycle through each part and insert it on the pGeoColl
        For i = 0 To pInGeoColl.GeometryCount - 1
            'get the current polyline
            pCurPol = New Polyline
            pPolColl = pCurPol

            pPolColl.AddGeometry(pInGeoColl.Geometry(i))

            pGeoColl.AddGeometry(pCurPol)
        Next i
        pInGeoColl = Nothing
        pCurPol = Nothing
        pPolColl = Nothing

        Exit Sub
Herr:
        MsgBox("error in BreakPolyIntoPolySegments: " & CStr(Err.Number))
    End Sub
    Public Function CreateBoundarySnapAgent(ByRef pFClass As IFeatureClass) As IFeatureSnapAgent
        Dim pFSA As IFeatureSnapAgent
        ' The agent snaps to any point on a feature's boundary rather than only to its vertices.
        ' It is returned without being added to the editor.
        pFSA = New FeatureSnap
        pFSA.FeatureClass = pFClass
        pFSA.HitType = ESRI.ArcGIS.Geometry.esriGeometryHitPartType.esriGeometryPartBoundary
        CreateBoundarySnapAgent = pFSA
    End Function
    Public Function FindItemInListBox(ByRef lsbListBox As System.Windows.Forms.ListBox, ByRef queryElem As String) As Short
        'if found item return index else return -1
        Dim j As Short
        ' Returns the index of the first entry that exactly matches queryElem, case-sensitively,
        ' or -1 when there is none.
        For j = 0 To lsbListBox.Items.Count - 1
            If StrComp(queryElem, VB6.GetItemString(lsbListBox, j)) = 0 Then
                FindItemInListBox = j
                Exit Function
            End If
        Next j
        FindItemInListBox = -1

    End Function
    Public Function FindItemInComboBox(ByRef cboComboBox As System.Windows.Forms.ComboBox, ByRef queryElem As String) As Short
        'if found item return index else return -1
        Dim j As Short
        ' Same exact, case-sensitive first-match search as FindItemInListBox, but over the combo
        ' box entries.
        For j = 0 To cboComboBox.Items.Count - 1
            If StrComp(queryElem, VB6.GetItemString(cboComboBox, j)) = 0 Then
                FindItemInComboBox = j
                Exit Function
            End If
        Next j
        FindItemInComboBox = -1

    End Function
End Module
