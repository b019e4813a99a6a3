' Computes a mean slope for each road segment from a DEM. The raster helpers fill sinks, smooth
' the DEM with a circular focal mean, and derive a percent-rise slope grid, all using analysis
' settings taken from the application. The line features are buffered into a new polygon shapefile
' whose Id field holds each source OID. Zonal statistics over those polygons, zoned by Id, give a
' table whose VALUE and MEAN fields are copied into a MEANSLOPE field on the buffers. A road
' segment's slope is then read from a buffer found by spatial search. Routines with an error
' handler show a message box instead of raising, so the functions among them return Nothing after
' a failure.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst

Module MeanSlopeFnct

    ''' <summary>
    ''' Function to create a polygon layer buffering the polyline input
    ''' </summary>
    ''' <param name="pFeatClass">IFeatureClass for roads</param>
    Public Function BufferLineFeatures(ByRef pFeatClass As IFeatureClass, ByRef distance As Double) As IFeatureClass
        On Error GoTo errorhandler

        Dim pDS As IDataset = pFeatClass
        Dim pFCur As IFeatureCursor
        Dim pGeoDS As IGeoDataset = pFeatClass
        Dim pFeat, pFeatOut As IFeature
        Dim pOutFeatClass As IFeatureClass
        Dim pPolyline As IPolyline
        Dim pGeom As IGeometry
        Dim pTopoOp As ITopologicalOperator
        Dim pFWS As IFeatureWorkspace
        Dim pWSEdit As IWorkspaceEdit

        Dim pShpWSF As IWorkspaceFactory
        Dim outfilename As String = ""

        ' The output name is built from the "buff" prefix and is unique within the input's
        ' workspace.
        outfilename = CreateUniqueRandomName(pDS.Workspace, "buff", esriDatasetType.esriDTFeatureClass)

        'open workspace
        pShpWSF = New ShapefileWorkspaceFactory
        ' The output class is created in a shapefile workspace opened at the input workspace's
        ' path, so the buffers sit beside the input data.
        pFWS = pShpWSF.OpenFromFile(pDS.Workspace.PathName, 0)

        pOutFeatClass = CreateWorkspaceFeatureClass( _
                pFWS, _
                outfilename, _
                esriFeatureType.esriFTSimple, _
                esriGeometryType.esriGeometryPolygon, _
                Nothing, Nothing, Nothing, _
                "", _
                pGeoDS.SpatialReference)

        ' The edit session is run on the input's workspace object, not on the newly opened
        ' shapefile workspace.
        pWSEdit = pDS.Workspace

        'loop through each segment and buffer
        pFCur = pFeatClass.Search(Nothing, False)
        pFeat = pFCur.NextFeature
        ' Editing starts without undo; the StopEditing(True) after the loop saves every stored
        ' buffer.
        pWSEdit.StartEditing(False)

        Do While Not pFeat Is Nothing

            pPolyline = pFeat.Shape
            pTopoOp = pPolyline
            pFeatOut = pOutFeatClass.CreateFeature()

            ' The distance is in the linear units of the line's spatial reference.
            pGeom = pTopoOp.Buffer(distance)
            pFeatOut.Shape = pGeom
            ' The source OID stored in Id is the zone value used by ComputeZonalStat and matched
            ' as VALUE in TransferZonalSlopeToBuffers.
            pFeatOut.Value(pFeatOut.Fields.FindField("Id")) = pFeat.OID

            pFeatOut.Store()
            pFeat = pFCur.NextFeature

        Loop
        pWSEdit.StopEditing(True)

        ' Returning here keeps the error handler from running on success.
        Return pOutFeatClass

errorhandler:
        MsgBox("error in buffering " & GetErrorLineNumberString(Erl()) & " " & Err.Description)
        If Not pWSEdit Is Nothing Then
            ' Edits are discarded on failure, and the function then returns Nothing.
            pWSEdit.StopEditing(False)
        End If
    End Function

    Public Function ComputeZonalStat(ByRef pFeatClass As IFeatureClass, ByRef pRaster As IGeoDataset) As ITable
        On Error GoTo errorHandler

        Dim pZonalMean As IZonalOp
        pZonalMean = New RasterZonalOp
        Dim pWorkspace As IWorkspace
        Dim pEnv As IRasterAnalysisEnvironment
        Dim pFCDesc As IFeatureClassDescriptor
        Dim pGeoDS As IGeoDataset = pFeatClass
        Dim sZoneField As String = "Id"

        pFCDesc = New FeatureClassDescriptor()
        ' Zones are keyed on the Id field rather than on the shapefile OIDs, so each zone equals
        ' the OID of the road it came from.
        pFCDesc.Create(pGeoDS, Nothing, sZoneField)
        pGeoDS = pFCDesc

        pEnv = pZonalMean
        Dim pWSF As IWorkspaceFactory
        pWSF = New RasterWorkspaceFactory
        pEnv.OutWorkspace = pWorkspace

        Dim pZonalMeanTable As ITable
        ' The True argument ignores NoData cells. The result holds one row per zone, with VALUE as
        ' the zone and MEAN as the average slope.
        pZonalMeanTable = pZonalMean.ZonalStatisticsAsTable(pGeoDS, pRaster, True)

        Return pZonalMeanTable
errorHandler:
        MsgBox("error in RSA-ComputeZonalStat: " & GetErrorLineNumberString(Erl()) & " " & Err.Description)
    End Function

    Public Sub TransferZonalSlopeToBuffers(ByRef pBuffClass As IFeatureClass, ByRef pMeanTable As ITable)
        On Error GoTo errorHandler
        Dim pDS As IDataset = pBuffClass
        Dim pFeat As IFeature
        Dim pFCur As IFeatureCursor
        Dim pRow As IRow
        Dim pQF As IQueryFilter
        Dim pCurs As ICursor

        Dim pWSEdit As IWorkspaceEdit = pDS.Workspace
        ' This sub opens and closes its own edit session, so it stops if one is already open; the
        ' buffers are then left without a MEANSLOPE field.
        If pWSEdit.IsBeingEdited() Then
            MsgBox("AddMeanField: workspace is currently being edited. exiting")
            Exit Sub
        End If
        ' The field is added before the edit session starts.
        AddFieldToFeatureClass(pBuffClass, "MEANSLOPE")

        Dim meanMeanFieldID As Integer = pMeanTable.FindField("MEAN")
        Dim meanSlopeFieldID As Integer = pBuffClass.FindField("MEANSLOPE")
        Dim idFieldID As Integer = pBuffClass.FindField("Id")

        pWSEdit.StartEditing(False)

        pFCur = pBuffClass.Search(Nothing, False)
        pFeat = pFCur.NextFeature

        'loop through each segment and transfer its mean slope
        pQF = New QueryFilter
        Do While Not pFeat Is Nothing
            ' The zonal table row is matched by its zone VALUE, the buffer's Id. A buffer with no
            ' such row is skipped and keeps its default MEANSLOPE.
            pQF.WhereClause = "VALUE = " & CStr(pFeat.Value(idFieldID))
            ' A new cursor is opened for every buffer, so the table is searched once per feature;
            ' for example, a buffer with Id 7 is matched by "VALUE = 7".
            pCurs = pMeanTable.Search(pQF, False)
            pRow = pCurs.NextRow
            If Not pRow Is Nothing Then
                ' Only the first matching row is used.
                pFeat.Value(meanSlopeFieldID) = pRow.Value(meanMeanFieldID)
                pFeat.Store()
            End If
            pFeat = pFCur.NextFeature
        Loop
        pWSEdit.StopEditing(True)
        Exit Sub
errorHandler:
        MsgBox("error in RSA-TransferZonalSlopeToBuffers: " & GetErrorLineNumberString(Erl()) & Err.Description)
        ' Pending edits are discarded when an error occurs.
        If pWSEdit.IsBeingEdited Then pWSEdit.StopEditing(False)
    End Sub

    Public Function CreateSlope(ByRef pDEMRaster As IRasterLayer, ByRef pApp As IApplication) As IGeoDataset
        On Error GoTo errorHandler
        'create a slope grid in percent from the dem
        Dim pSurfaceOp As ISurfaceOp
        pSurfaceOp = New RasterSurfaceOp

        Dim pRasterProps As IRasterProps
        pRasterProps = pDEMRaster.Raster

        Dim pRasEnv As IRasterAnalysisEnvironment
        pRasEnv = pSurfaceOp
        ' The analysis environment is set from the application's Spatial Analyst settings and the
        ' DEM's raster properties before the slope is run.
        SetSpatialAnalysisSettings(pRasEnv, GetSpatialAnalystSettings(pApp), pRasterProps)

        Dim pElevRaster, pSlopeGrid As IRaster
        Dim pSlopeGeoDS As IGeoDataset
        pElevRaster = pDEMRaster.Raster
        ' Percent rise is rise over run times 100; a 5 unit rise over a 100 unit run gives 5.
        pSlopeGrid = pSurfaceOp.Slope(pElevRaster, esriGeoAnalysisSlopeEnum.esriGeoAnalysisSlopePercentrise)
        pSlopeGeoDS = pSlopeGrid
        Return pSlopeGeoDS

errorHandler:
        MsgBox("error in RSA-CreateSlope: " & GetErrorLineNumberString(Erl()) & Err.Description)
    End Function

    Public Function FillAllSinks(ByRef pDEMRaster As IRasterLayer, ByRef pApp As IApplication) As IRaster
        On Error GoTo errorHandler
        Dim pHydroOp As IHydrologyOp
        pHydroOp = New RasterHydrologyOp
        Dim pRasterProps As IRasterProps
        pRasterProps = pDEMRaster.Raster

        Dim pRasEnv As IRasterAnalysisEnvironment
        pRasEnv = pHydroOp
        SetSpatialAnalysisSettings(pRasEnv, GetSpatialAnalystSettings(pApp), pRasterProps)

        ' Fill raises cells in depressions so that the returned surface has no sinks.
        Return pHydroOp.Fill(pDEMRaster)

errorHandler:
        MsgBox("error in RSA-FillSinks: " & Err.Description)
    End Function

    ''' <param name="radius">in crs units</param>
    Public Function SmoothDem(ByRef pDEMRaster As IRasterLayer, ByRef pApp As IApplication, ByRef radius As Double) As IRaster
        On Error GoTo errorHandler
        Dim pNeighOp As INeighborhoodOp
        pNeighOp = New RasterNeighborhoodOp

        Dim pRasterProps As IRasterProps
        pRasterProps = pDEMRaster.Raster
        Dim pRasEnv As IRasterAnalysisEnvironment
        pRasEnv = pNeighOp
        SetSpatialAnalysisSettings(pRasEnv, GetSpatialAnalystSettings(pApp), pRasterProps)

        Dim pfocalNeigh As IRasterNeighborhood
        pfocalNeigh = New RasterNeighborhood
        ' The radius is in map units; with 10 unit cells, a radius of 30 reaches about three cells
        ' in each direction.
        pfocalNeigh.SetCircle(radius, esriGeoAnalysisUnitsEnum.esriGeoAnalysisUnitsMap)

        ' Each output cell is the mean of the input cells inside the circle, and True ignores
        ' NoData cells.
        Return pNeighOp.FocalStatistics(pDEMRaster, esriGeoAnalysisStatisticsEnum.esriGeoAnalysisStatsMean, pfocalNeigh, True)

errorHandler:
        MsgBox("error in RSA-SmoothDEM: " & Err.Description)
    End Function

    ''' <summary>
    ''' function to get segment mean slope
    ''' </summary>
    Public Function GetSegmentMeanSlope(ByRef pRoadSeg As IFeature, ByRef pBuffClass As IFeatureClass) As Double
        'assumes pBuffClass has values from zonal mean overlaid with it
        Dim meanSlope As Double

        Dim pSpQF As ISpatialFilter = New SpatialFilter
        pSpQF.Geometry = pRoadSeg.Shape
        ' Within selects buffers that wholly contain the road segment's shape.
        pSpQF.SpatialRel = esriSpatialRelEnum.esriSpatialRelWithin
        Dim pFCurs2 As IFeatureCursor = pBuffClass.Search(pSpQF, False)
        Dim pFeat2 As IFeature = pFCurs2.NextFeature
        ' If no buffer contains the segment, the Double default of 0 is returned; if several do,
        ' only the first is read.
        If Not pFeat2 Is Nothing Then
            meanSlope = pFeat2.Value(pFeat2.Fields.FindField("MEANSLOPE"))
        End If
        pSpQF = Nothing
        pFCurs2 = Nothing
        pFeat2 = Nothing
        Return meanSlope
    End Function

End Module
