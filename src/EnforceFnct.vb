''' <summary>
''' Rewrites line features in place. SimplifyPaths replaces each multipart polyline with one new
''' feature per part and copies all attributes onto each new feature. ForceEndConnectivity searches
''' at the from and to points of each feature and passes the features found to SplitSeachAtPoint.
''' SplitSeachAtPoint cuts those features at the point, stores the pieces as new features with
''' copied attributes and deletes each cut feature. Any error shows a message box with the error
''' number and ends that routine.
''' </summary>
Module EnforceFnct

    Public Sub SimplifyPaths(ByRef pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass)
        On Error GoTo L0
        Dim i As Short
        Dim pFcs As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        pFcs = pFeatClass.Search(Nothing, False)
        Dim pElexOriginal As ESRI.ArcGIS.Geodatabase.IFeature
        pElexOriginal = pFcs.NextFeature
        Dim pGcl As ESRI.ArcGIS.Geometry.IGeometryCollection
        Dim pFtrNew As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pLine As ESRI.ArcGIS.Geometry.IPolyline
        Dim pNewLine As ESRI.ArcGIS.Geometry.IPolyline
        Dim pNcl As ESRI.ArcGIS.Geometry.IGeometryCollection
        While Not (pElexOriginal Is Nothing)
            pLine = pElexOriginal.Shape
            pGcl = pLine
            ' Single-part lines are left as they are; a multipart line is deleted only after all
            ' of its parts are stored as new features.
            If pGcl.GeometryCount > 1 Then
                ' found multi part
                For i = 0 To pGcl.GeometryCount - 1
                    pNewLine = New ESRI.ArcGIS.Geometry.PolylineClass
                    pNcl = pNewLine
                    pNcl.AddGeometry(pGcl.Geometry(i))
                    pFtrNew = pFeatClass.CreateFeature
                    CopyAllAtributes(pElexOriginal, pFtrNew)
                    pFtrNew.Shape = pNewLine
                    pFtrNew.Store()
                Next i
                pElexOriginal.Delete()
            End If
            pElexOriginal = pFcs.NextFeature
        End While
        pFcs = Nothing
        pElexOriginal = Nothing
        pLine = Nothing
        pGcl = Nothing
        pFtrNew = Nothing
        pNewLine = Nothing
        pNcl = Nothing
        Exit Sub
L0:
        MsgBox("error in SimplifyPaths " & Err.Number)
    End Sub

    Public Sub ForceEndConnectivity(ByRef pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass)
        On Error GoTo L0

        Dim pFCs As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        pFCs = pFeatClass.Search(Nothing, False)
        Dim pFtr As ESRI.ArcGIS.Geodatabase.IFeature
        pFtr = pFCs.NextFeature
        Dim pLine As ESRI.ArcGIS.Geometry.IPolyline
        Dim pSF As ESRI.ArcGIS.Geodatabase.ISpatialFilter
        pSF = New ESRI.ArcGIS.Geodatabase.SpatialFilterClass
        ' One spatial filter is reused for both ends of every feature by changing its Geometry,
        ' and each search opens a new cursor.
        pSF.SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelWithin
        While Not pFtr Is Nothing
            pLine = pFtr.Shape
            pSF.Geometry = pLine.FromPoint()
            Dim pFCu As ESRI.ArcGIS.Geodatabase.IFeatureCursor
            pFCu = pFeatClass.Search(pSF, False)
            With pLine
                ' The cut point passed on is the same endpoint the search just used.
                SplitSeachAtPoint(pFCu, .FromPoint, pFeatClass)
            End With
            pSF.Geometry = pLine.ToPoint()
            pFCu = pFeatClass.Search(pSF, False)
            With pLine
                SplitSeachAtPoint(pFCu, .ToPoint, pFeatClass)
            End With
            pFtr = pFCs.NextFeature
        End While
        Exit Sub
L0:
        MsgBox("error in ForceEndConnectivity " & Err.Number)
    End Sub


    Private Sub SplitSeachAtPoint(ByRef pCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor, ByRef pPoint As ESRI.ArcGIS.Geometry.IPoint, _
                            ByRef pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass)
        On Error GoTo L0
        Dim pFtr, pFtrNew As ESRI.ArcGIS.Geodatabase.IFeature
        pFtr = pCursor.NextFeature
        Dim pNls(2) As ESRI.ArcGIS.Geometry.IPolyline
        While Not pFtr Is Nothing
            Dim pLine As ESRI.ArcGIS.Geometry.IPolyline
            pLine = pFtr.Shape
            ' Only pNls(0) and pNls(1) are used, and a piece left as Nothing is skipped; the
            ' source feature is deleted even when neither piece exists.
            CutPolylineAtPoint(pLine, pPoint, pNls)
            If Not pNls(0) Is Nothing Then
                pFtrNew = pFClass.CreateFeature
                CopyAllAtributes(pFtr, pFtrNew)
                pFtrNew.Shape = pNls(0)
                pFtrNew.Store()
            End If
            If Not pNls(1) Is Nothing Then
                pFtrNew = pFClass.CreateFeature
                CopyAllAtributes(pFtr, pFtrNew)
                pFtrNew.Shape = pNls(1)
                pFtrNew.Store()
            End If
            pFtr.Delete()
            pFtr = pCursor.NextFeature
        End While
        pFtr = Nothing
        pFtrNew = Nothing
        Exit Sub
L0:
        MsgBox("error in SplitSeachAtpoint " & Err.Number)
    End Sub

End Module
