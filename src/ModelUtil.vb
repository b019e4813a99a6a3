' Shared helpers for ArcObjects-based analysis code. They cover copying raster analysis settings
' between environments, reopening the raster dataset behind a layer, enabling the Spatial Analyst
' extension, and reading a raster cell value. They also validate numeric text, find list-box
' items, give unit conversion factors, create feature classes with default fields, build unused
' dataset names, and read feature field values with fallbacks. Each routine stands alone except
' CreateUniqueRandomName, which loops on IsUniqueName. Routines with an error handler report
' failures in a message box and return Nothing or a default instead of raising.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module ModelUtil

    ''' <summary>
    ''' Copies settings into pEnv1. The spatial reference, cell size and extent come from pRasProps
    ''' when given, otherwise from pEnv2. Workspace, prefixes, mask, verify type, cell size and
    ''' extent are applied only inside the pEnv2 block, so with pRasProps but no pEnv2 only the
    ''' spatial reference reaches pEnv1.
    ''' </summary>
    Public Sub SetSpatialAnalysisSettings(ByRef pEnv1 As ESRI.ArcGIS.GeoAnalyst.IRasterAnalysisEnvironment, ByRef pEnv2 As ESRI.ArcGIS.GeoAnalyst.IRasterAnalysisEnvironment, Optional ByRef pRasProps As ESRI.ArcGIS.DataSourcesRaster.IRasterProps = Nothing)
        On Error GoTo ErrorHandler

        Dim dCellSize As Double
        Dim pExtent As ESRI.ArcGIS.Geometry.IEnvelope

        'Try to get properties directly from input raster
        '(this is most important if input is NOT a Raster Dataset)
        If Not pRasProps Is Nothing Then
            If Not pRasProps.SpatialReference Is Nothing Then
                pEnv1.OutSpatialReference = pRasProps.SpatialReference
            End If
            ' MeanCellSize.X alone is taken as the cell size, so the raster is treated as having
            ' square cells.
            dCellSize = pRasProps.MeanCellSize.X
            pExtent = pRasProps.Extent
        ElseIf Not pEnv2 Is Nothing Then
            'Try to get settings from pEnv2
            If Not pEnv2.OutSpatialReference Is Nothing Then
                pEnv1.OutSpatialReference = pEnv2.OutSpatialReference
            End If
            pEnv2.GetCellSize(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, dCellSize)
            pEnv2.GetExtent(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, pExtent)
        End If

        'Assign environmental settings
        If Not pEnv2 Is Nothing Then
            pEnv1.OutWorkspace = pEnv2.OutWorkspace
            pEnv1.DefaultOutputRasterPrefix = pEnv2.DefaultOutputRasterPrefix
            pEnv1.DefaultOutputVectorPrefix = pEnv2.DefaultOutputVectorPrefix
            If Not pEnv2.Mask Is Nothing Then
                pEnv1.Mask = pEnv2.Mask
            End If
            ' A cell size of 0 means none was obtained, because the Double was never assigned, so
            ' pEnv1 keeps its own cell size.
            If dCellSize <> 0 Then pEnv1.SetCellSize(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, dCellSize)
            If Not pExtent Is Nothing Then pEnv1.SetExtent(ESRI.ArcGIS.GeoAnalyst.esriRasterEnvSettingEnum.esriRasterEnvValue, pExtent)

            pEnv1.VerifyType = pEnv2.VerifyType

        End If

        Exit Sub
' Any settings already copied before the failure stay on pEnv1; the error is only shown, not
' raised.
ErrorHandler:

        MsgBox("Failed in SetSpatialAnalysisSettings: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Casts the layer to IDataset and reopens the dataset by name from the layer's workspace. The
    ''' workspace must support IRasterWorkspace. With no error handler, a failed cast or open
    ''' surfaces as an exception to the caller.
    ''' </summary>
    Public Function GetRasterDataset(ByRef pRasLayer As ESRI.ArcGIS.Carto.IRasterLayer) As ESRI.ArcGIS.Geodatabase.IRasterDataset
        'Adapted from Hydrology model
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
        Dim pRasWorkspace As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace

        pDataset = CType(pRasLayer, ESRI.ArcGIS.Geodatabase.IDataset)
        pWorkspace = pDataset.Workspace
        pRasWorkspace = CType(pWorkspace, ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace)

        Dim pRasterDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset
        pRasterDataset = pRasWorkspace.OpenRasterDataset(pDataset.Name)

        GetRasterDataset = pRasterDataset

        pDataset = Nothing
        pWorkspace = Nothing
        pRasWorkspace = Nothing
    End Function

    'Checks out spatial analyst license
    Public Sub CheckSpatialAnalystLicense()
        On Error GoTo ErrorHandler

        Dim pExtMngr As ESRI.ArcGIS.esriSystem.IExtensionManager
        Dim pExtMngrAdmin As ESRI.ArcGIS.esriSystem.IExtensionManagerAdmin
        Dim pExtConfig As ESRI.ArcGIS.esriSystem.IExtensionConfig
        Dim pUID As ESRI.ArcGIS.esriSystem.IUID
        ' The UID is identified by ProgID string; the same UID object is used both to add the
        ' extension and to look it up.
        pUID = New ESRI.ArcGIS.esriSystem.UID

        pUID.Value = "esriCore.SAExtension.1"

        ' A new extension manager is created here rather than reusing an application's manager,
        ' and the extension is added before FindExtension so the lookup can find it.
        pExtMngrAdmin = New ESRI.ArcGIS.esriSystem.ExtensionManager
        'UID as first parameter
        pExtMngrAdmin.AddExtension(pUID, Nothing)
        pExtMngr = pExtMngrAdmin

        pExtConfig = pExtMngr.FindExtension(pUID)
        ' Setting the state to enabled is what checks out the license; if it is unavailable, the
        ' failure goes to the error handler's message box.
        pExtConfig.State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled

        Exit Sub

ErrorHandler:
        MsgBox(("Failed in License Checking " & Err.Description))

    End Sub

    Public Function GetSpatialAnalystSettings(ByRef pApp As ESRI.ArcGIS.Framework.IApplication) As ESRI.ArcGIS.GeoAnalyst.IRasterAnalysisEnvironment

        On Error GoTo ErrorHandler

        Dim pSaRasterEnv As ESRI.ArcGIS.GeoAnalyst.IRasterAnalysisEnvironment

        ' A new RasterSettings object is returned as the raster analysis environment; if creation
        ' fails, the function returns Nothing after the message.
        pSaRasterEnv = New ESRI.ArcGIS.SpatialAnalystUI.RasterSettings

        GetSpatialAnalystSettings = pSaRasterEnv

        pSaRasterEnv = Nothing

        Exit Function

ErrorHandler:
        MsgBox("Failed in getting SpatialAnalyst Setting " & GetErrorLineNumberString(Erl()) & Err.Description)


    End Function

    'Returns cell value in pointerLayer at pPoint, assumes same spatial reference
    Public Function GetCellValue(ByRef pRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer, ByRef pPoint As ESRI.ArcGIS.Geometry.IPoint) As String

        Dim pNewPoint As ESRI.ArcGIS.Geometry.IPoint
        ' Only X and Y are copied into a fresh point, so the caller's point is left untouched.
        ' Because the fresh point carries no spatial reference of the caller's, the point must
        ' already be in the layer's coordinates.
        pNewPoint = New ESRI.ArcGIS.Geometry.Point
        pNewPoint.X = pPoint.X
        pNewPoint.Y = pPoint.Y

        Dim pIdent As ESRI.ArcGIS.Carto.IIdentify
        pIdent = pRasterLayer 'QI

        Dim pArr As ESRI.ArcGIS.esriSystem.IArray
        ' Identify returns Nothing when no cell lies under the point, which the else branch maps
        ' to the text NoData.
        pArr = pIdent.Identify(pNewPoint)

        Dim pRasterIdentifyObj As ESRI.ArcGIS.Carto.IRasterIdentifyObj
        If Not pArr Is Nothing Then
            ' Only the first identify result is read; its Name is returned as the cell value text.
            pRasterIdentifyObj = pArr.Element(0)

            GetCellValue = pRasterIdentifyObj.Name
        Else
            GetCellValue = "NoData"
        End If

        pNewPoint = Nothing
        pArr = Nothing
        pIdent = Nothing
        pRasterIdentifyObj = Nothing

    End Function

    Public Function ValidatePosInt(ByRef sString As String) As Boolean
        ' Accepts only whole numbers from 1 to Short.MaxValue. For example, "12" passes, while
        ' "0", "12.5", "40000" and "abc" fail. The And operators do not short-circuit, but Val of
        ' non-numeric text gives 0, so the later tests run harmlessly.
        If IsNumeric(sString) And Val(sString) > 0 And Val(sString) = Int(Val(sString)) And Val(sString) <= Short.MaxValue Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Returns the index of the first item whose text matches sItem exactly, or -1 when none does,
    ''' including for an empty list.
    ''' </summary>
    Public Function GetItemIndex(ByRef lsbList As System.Windows.Forms.ListBox, ByRef sItem As String) As Short
        Dim nIdx As Short

        For nIdx = 0 To lsbList.Items.Count - 1
            If StrComp(sItem, VB6.GetItemString(lsbList, nIdx)) = 0 Then Return nIdx
        Next nIdx

        Return -1
    End Function

    ''' <summary>
    ''' Returns the multiplier from meters to the given unit. For example, 5 m in feet is 5 * 3.281
    ''' = 16.405. Any unit not listed leaves the factor at 0.
    ''' </summary>
    Public Function ConvertMeterTo(ByRef mapUnits As ESRI.ArcGIS.esriSystem.esriUnits) As Double
        'meters to unit
        Dim dConversionFactor As Double
        Select Case mapUnits
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriInches
                dConversionFactor = 39.37
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriFeet
                dConversionFactor = 3.281
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriYards
                dConversionFactor = 1.094
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriMiles
                dConversionFactor = 0.0006212
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriMillimeters
                dConversionFactor = 1000
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriCentimeters
                dConversionFactor = 100
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriDecimeters
                dConversionFactor = 10
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriMeters
                dConversionFactor = 1
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriKilometers
                dConversionFactor = 0.001
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriNauticalMiles
                dConversionFactor = 0.00054
        End Select

        Return dConversionFactor
    End Function


    ''' <summary>
    ''' Returns Nothing without creating anything when the workspace is Nothing, the name is empty,
    ''' or an annotation type arrives without a CLSID. Because pCLSID, geomType and pFields are
    ''' ByRef, values built here are written back to the caller's variables.
    ''' </summary>
    Public Function CreateWorkspaceFeatureClass(ByRef featWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace, ByRef name As String, ByRef featType As ESRI.ArcGIS.Geodatabase.esriFeatureType, Optional ByRef geomType As ESRI.ArcGIS.Geometry.esriGeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint, Optional ByRef pFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing, Optional ByRef pCLSID As ESRI.ArcGIS.esriSystem.UID = Nothing, Optional ByRef pCLSEXT As ESRI.ArcGIS.esriSystem.UID = Nothing, Optional ByRef ConfigWord As String = "", Optional ByRef pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        On Error GoTo ErrorHandler


        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        pFeatClass = Nothing ' default

        If featWorkspace Is Nothing Then Exit Function
        If name = "" Then Exit Function

        If pCLSID Is Nothing Then
            pCLSID = Nothing
            pCLSID = New ESRI.ArcGIS.esriSystem.UID
            ' The feature type fixes the class ID and, for junctions and edges, overrides
            ' geomType. Simple features only promote a line type to polyline, and complex
            ' junctions keep the geometry type passed in.
            Select Case featType
                Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple
                    pCLSID.Value = "esriCore.Feature"
                    If geomType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryLine Then geomType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimpleJunction
                    geomType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                    pCLSID.Value = "esriCore.SimpleJunctionFeature"
                Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTComplexJunction
                    pCLSID.Value = "esriCore.ComplexJunctionFeature"
                Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimpleEdge
                    geomType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                    pCLSID.Value = "esriCore.SimpleEdgeFeature"
                Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTComplexEdge
                    geomType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                    pCLSID.Value = "esriCore.ComplexEdgeFeature"
                Case ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation
                    Exit Function
            End Select

        End If

        ' When no fields are supplied, a minimal set is built: one geometry field named shape and
        ' one OBJECTID field.
        If pFields Is Nothing Or IsNothing(pFields) Then
            Dim pGeomDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
            Dim pGeomDefEdit As ESRI.ArcGIS.Geodatabase.IGeometryDefEdit
            Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
            Dim pFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
            Dim pField As ESRI.ArcGIS.Geodatabase.IField
            Dim pSpatRefTemp As ESRI.ArcGIS.Geometry.ISpatialReference

            pFieldsEdit = New ESRI.ArcGIS.Geodatabase.Fields
            pGeomDef = New ESRI.ArcGIS.Geodatabase.GeometryDef
            pGeomDefEdit = pGeomDef
            If pSpatRef Is Nothing Or IsNothing(pSpatRef) Then
                ' The default unknown coordinate system spans 0 to 21474.83645 in X and Y at
                ' 100000 units per map unit. That gives 21474.83645 * 100000 = 2,147,483,645
                ' steps, just under Int32.MaxValue.
                pSpatRefTemp = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystem
                pSpatRefTemp.SetDomain(0, 21474.83645, 0, 21474.83645)
                pSpatRefTemp.SetFalseOriginAndUnits(0, 0, 100000)

            Else
                pSpatRefTemp = pSpatRef
            End If
            With pGeomDefEdit
                .GeometryType = geomType
                ' A single spatial index grid of size 10 is used, with no M or Z values.
                .GridCount = 1
                .GridSize(0) = 10
                .AvgNumPoints = 2
                .HasM = False
                .HasZ = False
                .SpatialReference = pSpatRefTemp
            End With
            pField = New ESRI.ArcGIS.Geodatabase.Field
            pFieldEdit = pField
            pFieldEdit.Name = "shape"
            pFieldEdit.AliasName = "geometry"
            pFieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
            pFieldEdit.GeometryDef = pGeomDef
            pFieldsEdit.AddField(pField)

            pField = New ESRI.ArcGIS.Geodatabase.Field
            pFieldEdit = pField
            pFieldEdit.Name = "OBJECTID"
            pFieldEdit.AliasName = "object identifier"
            pFieldEdit.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
            pFieldsEdit.AddField(pField)

            pFields = pFieldsEdit
        End If


        If pCLSEXT Is Nothing Then
            pCLSEXT = Nothing
        End If

        Dim sShapeFld As String
        Dim fieldIdx As Short

        ' The shape field name handed to CreateFeatureClass is the name of the last geometry field
        ' found. With caller-supplied fields lacking one, it stays Nothing.
        For fieldIdx = 0 To pFields.FieldCount - 1
            If pFields.Field(fieldIdx).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry Then
                sShapeFld = pFields.Field(fieldIdx).Name
            End If
        Next fieldIdx


        ' Errors from creation jump to the handler, which shows the message and leaves the
        ' function returning Nothing.
        pFeatClass = featWorkspace.CreateFeatureClass(name, pFields, pCLSID, pCLSEXT, featType, sShapeFld, ConfigWord)

        Return pFeatClass

ErrorHandler:
        MsgBox(GetErrorLineNumberString(Erl()) & " " & Err.Description, MsgBoxStyle.Information, "createWorkspaceFeatureClass")

    End Function

    ''' <summary>
    ''' Appends a random number from 1 to 2148 to baseName until the workspace has no dataset of
    ''' that type with the name. For example, Next = 5,432,100 gives Int(5.4321 + 1) = 6, so the
    ''' name is baseName6.
    ''' </summary>
    Public Function CreateUniqueRandomName(ByRef pWks As ESRI.ArcGIS.Geodatabase.IWorkspace, ByRef baseName As String, ByRef DsType As ESRI.ArcGIS.Geodatabase.esriDatasetType) As String
        Randomize()
        Dim rndObj As System.Random
        rndObj = New System.Random

        Dim rndNmbr As Integer
        ' Random.Next is below Int32.MaxValue, so dividing by 1,000,000 and adding 1 stays under
        ' 2148.48, and Int floors it into 1 to 2148.
        rndNmbr = Int(rndObj.Next / 1000000 + 1)

        Dim newName As String
        newName = baseName + CStr(rndNmbr)

        While Not IsUniqueName(pWks, newName, DsType)
            rndNmbr = Int(rndObj.Next / 1000000 + 1)
            newName = baseName + CStr(rndNmbr)
        End While

        CreateUniqueRandomName = newName
    End Function

    'Checks for a unique name in dataset
    Public Function IsUniqueName(ByRef pWks As ESRI.ArcGIS.Geodatabase.IWorkspace, ByRef sName As String, ByRef DsType As ESRI.ArcGIS.Geodatabase.esriDatasetType) As Boolean
        Dim pDatasetName As ESRI.ArcGIS.Geodatabase.IDatasetName
        Dim pEnumDatasetName As ESRI.ArcGIS.Geodatabase.IEnumDatasetName

        pEnumDatasetName = pWks.DatasetNames(DsType)

        pDatasetName = pEnumDatasetName.Next
        While Not pDatasetName Is Nothing
            If StrComp(pDatasetName.Name, sName) = 0 Then Return False
            pDatasetName = pEnumDatasetName.Next
        End While

        Return True
    End Function

    ''' <summary>
    ''' Adds a Double field named sName with no other properties set; there is no error handler, so
    ''' a failed AddField raises to the caller.
    ''' </summary>
    Public Sub AddFieldToFeatureClass(ByRef pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByRef sName As String)
        Dim pNewField As ESRI.ArcGIS.Geodatabase.IField
        Dim pNewFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit

        pNewField = New ESRI.ArcGIS.Geodatabase.Field
        pNewFieldEdit = pNewField
        With pNewFieldEdit
            .Name = sName
            .Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
        End With
        pFeatClass.AddField(pNewField)
    End Sub

    ''' <summary>
    ''' lIndex of -1 marks a missing field and returns iDefault, as do null and non-numeric values.
    ''' A numeric value is converted to Short on return, so one outside the Short range raises an
    ''' overflow.
    ''' </summary>
    Public Function GetIntegerFieldValue(ByRef pFeat As ESRI.ArcGIS.Geodatabase.IFeature, ByRef lIndex As Integer, ByRef iDefault As Short) As Short
        If lIndex > -1 Then If IsNumeric(pFeat.Value(lIndex)) Then Return pFeat.Value(lIndex)
        Return iDefault
    End Function

    ''' <summary>
    ''' Same rules as GetIntegerFieldValue, but the numeric value is returned as Double, so no Short
    ''' range limit applies.
    ''' </summary>
    Public Function GetDoubleFieldValue(ByRef pFeat As ESRI.ArcGIS.Geodatabase.IFeature, ByRef lIndex As Integer, ByRef iDefault As Double) As Double
        If lIndex > -1 Then If IsNumeric(pFeat.Value(lIndex)) Then Return pFeat.Value(lIndex)
        Return iDefault
    End Function

    Public Function GetStringFieldValue(ByRef pFeat As ESRI.ArcGIS.Geodatabase.IFeature, ByRef lIndex As Integer, ByRef iDefault As String) As String
        ' An index of -1 or a null value returns the default; any other value is returned as it
        ' converts to String.
        If lIndex > -1 Then If Not IsDBNull(pFeat.Value(lIndex)) Then Return pFeat.Value(lIndex)

        Return iDefault
    End Function

    ''' <summary>
    ''' Returns acres per square unit, so an area in square units times the factor gives acres. For
    ''' example, 10,000 square meters * 0.00024709661 is about 2.47 acres. Decimeters, nautical
    ''' miles and any other unlisted unit give 0.
    ''' </summary>
    Public Function ConvertToAcre(ByRef units As ESRI.ArcGIS.esriSystem.esriUnits) As Double
        Dim dValue As Double

        Select Case units
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriInches
                dValue = 1.5941335883947074E-07
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriFeet
                dValue = 2.295684113865932E-05
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriYards
                dValue = 0.00020661157024793388
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriMiles
                dValue = 639.7953
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriMillimeters
                dValue = 2.470966147763776E-10
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriCentimeters
                dValue = 2.4709661477637755E-08
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriMeters
                dValue = 0.00024709661477637757
            Case ESRI.ArcGIS.esriSystem.esriUnits.esriKilometers
                dValue = 247.0966
        End Select

        Return dValue
    End Function

End Module
