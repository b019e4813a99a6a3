' Maintains parent and child links between road segment features keyed by an RSAID field, where
' each feature holds up to three parent ids and one child id in fields whose indexes the caller
' passes in. IdentifyUpperLower finds the segments meeting at a point and orders them with those
' ending at the point first and the one leaving it last, which is the layout ReuniteChild reads
' when linking them. SevereChild, ChangeOneParent and HasParents clear, swap and test those links,
' and SetUpstream walks them to write a culvert number on every ancestor. The remaining helpers
' sum a field per culvert, move or split numeric attributes, and renumber line end nodes, saving
' edits with Store as they go.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module ConnectFnct
    ''' <summary>
    ''' Returns the one positive entry when exactly one exists, -1 when none is positive and -100
    ''' when two or more are, so callers can tell an empty list from an ambiguous one; zero and
    ''' negative entries are ignored. Example: {0, 7, -1} gives 7, and {3, 5} gives -100.
    ''' </summary>
    Public Function CheckUniqueChild(ByRef lChildren() As Integer) As Integer
        Dim i As Short
        Dim lCount As Short
        Dim lUID As Integer
        lCount = 0
        lUID = -1
        Dim lLB As Short = LBound(lChildren)
        Dim lUB As Short = UBound(lChildren)

        For i = lLB To lUB
            If lChildren(i) > 0 Then
                lCount = lCount + 1
                lUID = lChildren(i)
            End If
        Next i

        If lCount = 0 Then
            Return -1
        ElseIf lCount = 1 Then
            Return lUID
        Else
            Return -100
        End If
    End Function

    ''' <summary>
    ''' Treats the last element as the downstream segment and every earlier one as flowing into it.
    ''' Each earlier segment gets the source's lIdx value in its child field lChx, and the source
    ''' records up to three of their lIdx values in its parent fields. Nothing is written when the
    ''' last element is Nothing.
    ''' </summary>
    Public Sub ReuniteChild(ByRef pSegments() As ESRI.ArcGIS.Geodatabase.IFeature, ByRef lP1x As Integer, _
                            ByRef lP2x As Integer, ByRef lP3x As Integer, ByRef lChx As Integer, ByRef lIdx As Integer)
        Dim pSource As ESRI.ArcGIS.Geodatabase.IFeature
        pSource = pSegments(UBound(pSegments))
        If Not pSource Is Nothing Then
            Dim i2 As Integer
            For i2 = 0 To UBound(pSegments) - 1
                pSegments(i2).Value(lChx) = pSource.Value(lIdx)
                pSegments(i2).Store()
            Next i2

            Dim lParentIndexes(2) As Integer
            lParentIndexes(0) = lP1x
            lParentIndexes(1) = lP2x
            lParentIndexes(2) = lP3x
            Dim j As Short
            j = 2
            ' Caps the parent slots at the number of upstream segments. Example: three elements
            ' (UBound 2) give j = 1, so only lP1x and lP2x are set and lP3x keeps its old value;
            ' with five or more elements, only the first three upstream ids become parents.
            If UBound(pSegments) - 1 < j Then j = UBound(pSegments) - 1

            Dim i As Integer
            For i = 0 To j
                pSource.Value(lParentIndexes(i)) = pSegments(i).Value(lIdx)
                pSource.Store()
            Next i
        End If
        pSource = Nothing
    End Sub 'ReuniteChild

    ''' <summary>
    ''' Walks depth-first up the parent links from pFeat. Each parent id above zero is looked up by
    ''' RSAID, the first match gets lCulNo in field lCx and is saved, and the walk repeats from it.
    ''' A branch ends where all three parent fields are zero or negative or no feature matches, and
    ''' pFeat itself is not written.
    ''' </summary>
    Public Sub SetUpstream(ByRef lCulNo As Integer, ByRef pRoad As ESRI.ArcGIS.Carto.IFeatureLayer, _
                            ByRef pFeat As ESRI.ArcGIS.Geodatabase.IFeature, ByRef lP1x As Integer, _
                            ByRef lP2x As Integer, ByRef lP3x As Integer, ByRef lCx As Object)
        Dim aParents(2) As Integer
        aParents(0) = CInt(pFeat.Value(lP1x))
        aParents(1) = CInt(pFeat.Value(lP2x))
        aParents(2) = CInt(pFeat.Value(lP3x))
        Dim i As Short
        For i = 0 To 2
            If aParents(i) > 0 Then
                Dim pQFltr As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass()
                pQFltr.WhereClause = "RSAID = " & aParents(i)
                Dim pFdset As ESRI.ArcGIS.Geodatabase.IFeatureCursor = pRoad.Search(pQFltr, False)
                Dim pElex As ESRI.ArcGIS.Geodatabase.IFeature = pFdset.NextFeature
                If Not (pElex Is Nothing) Then
                    pElex.Value(lCx) = lCulNo
                    pElex.Store()
                    SetUpstream(lCulNo, pRoad, pElex, lP1x, lP2x, lP3x, lCx)
                End If
                pQFltr = Nothing
                pElex = Nothing
                pFdset = Nothing
            End If
        Next
    End Sub 'SetUpstream

    ''' <summary>
    ''' Replaces only the first parent field, checked in the order lP1x, lP2x, lP3x, that equals
    ''' lOldParentId; when no slot matches or no child has that RSAID, nothing is stored.
    ''' </summary>
    Public Sub ChangeOneParent(ByRef pLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef lChildId As Integer, _
                               ByRef lOldParentId As Integer, ByRef lNewParentId As Integer, ByRef lP1x As Integer, _
                               ByRef lP2x As Integer, ByRef lP3x As Integer, ByRef lIdx As Integer)
        Dim pQFltr As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
        pQFltr.WhereClause = "RSAID = " & lChildId
        Dim pFSte As ESRI.ArcGIS.Geodatabase.IFeatureCursor = pLayer.Search(pQFltr, False)
        Dim pChld As ESRI.ArcGIS.Geodatabase.IFeature
        pChld = pFSte.NextFeature
        If Not (pChld Is Nothing) Then
            If pChld.Value(lP1x) = lOldParentId Then
                ' Wow, neat, found it.
                pChld.Value(lP1x) = lNewParentId
                pChld.Store()
            ElseIf pChld.Value(lP2x) = lOldParentId Then
                ' Wow, neat, found it.
                pChld.Value(lP2x) = lNewParentId
                pChld.Store()
            ElseIf pChld.Value(lP3x) = lOldParentId Then
                ' Wow, neat, found it.
                pChld.Value(lP3x) = lNewParentId
                pChld.Store()
            End If
        End If
        pFSte = Nothing
        pQFltr = Nothing
        pChld = Nothing
    End Sub 'ChangeOneParent

    ''' <summary>
    ''' Uses -1 as the empty-slot value, so any other value, including 0, counts as a parent, unlike
    ''' SetUpstream, which follows only positive ids.
    ''' </summary>
    Public Function HasParents(ByRef pFeat As ESRI.ArcGIS.Geodatabase.IFeature, _
                               ByRef lP1x As Integer, ByRef lP2x As Integer, ByRef lP3x As Integer) As Boolean
        If Not (pFeat.Value(lP1x) = -1) Then
            Return True
        ElseIf Not (pFeat.Value(lP2x) = -1) Then
            Return True
        ElseIf Not (pFeat.Value(lP3x) = -1) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each parent listed in the child's parent fields gets -1 in its child field, and then the
    ''' child's own three parent fields are reset to -1. The reset has to come after the loop
    ''' because the loop reads those ids. The lP arguments are field indexes held as Object.
    ''' </summary>
    Public Sub SevereChild(ByRef pChild As ESRI.ArcGIS.Geodatabase.IFeature, ByRef pLayer As ESRI.ArcGIS.Carto.IFeatureLayer, _
                           ByRef lP1x As Object, ByRef lP2x As Object, ByRef lP3x As Object, ByRef lChx As Object)
        Dim pQFltr As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
        Dim aParents(2) As Integer
        aParents(0) = CInt(lP1x)
        aParents(1) = CInt(lP2x)
        aParents(2) = CInt(lP3x)
        Dim i As Short
        Dim pParent As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pFSte As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim lFid As Integer
        For i = 0 To 2
            lFid = CInt(pChild.Value(aParents(i)))
            If lFid <> -1 Then
                pQFltr.WhereClause = "RSAID = " & lFid
                pFSte = pLayer.Search(pQFltr, False)
                pParent = pFSte.NextFeature
                If Not (pParent Is Nothing) Then
                    pParent.Value(lChx) = -1
                    pParent.Store()
                End If
            End If
        Next
        pChild.Value(lP1x) = -1
        pChild.Value(lP2x) = -1
        pChild.Value(lP3x) = -1
        pChild.Store()

        pQFltr = Nothing
        pFSte = Nothing
        pParent = Nothing
    End Sub 'SevereChild

    ''' <summary>
    ''' Returns the features touching pPoint, with those whose to-point lies on the point first and,
    ''' last, the one whose FROMPT equals the first of those features' lTpx value. Example: two
    ''' lines ending at the point and one leaving it give {in1, in2, out}. When one feature touches,
    ''' a one-element array is returned. If none touch, or none ends at the point, the code shows a
    ''' message and returns Nothing.
    ''' </summary>
    Public Function IdentifyUpperLower(ByRef pLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef pPoint As ESRI.ArcGIS.Geometry.IPoint, ByRef lTpx As Integer) As ESRI.ArcGIS.Geodatabase.IFeature()
        On Error GoTo L1
        Dim pSptFlt As ESRI.ArcGIS.Geodatabase.ISpatialFilter = New ESRI.ArcGIS.Geodatabase.SpatialFilterClass
        pSptFlt.Geometry = pPoint
        pSptFlt.SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelTouches
        Dim pDset As ESRI.ArcGIS.Geodatabase.IDataset = pLayer ' as IDataset
        Dim pSnSet As ESRI.ArcGIS.Geodatabase.ISelectionSet = pLayer.FeatureClass.Select(pSptFlt, ESRI.ArcGIS.Geodatabase.esriSelectionType.esriSelectionTypeHybrid, ESRI.ArcGIS.Geodatabase.esriSelectionOption.esriSelectionOptionNormal, pDset.Workspace)
        Dim pFdset As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        pSnSet.Search(Nothing, False, pFdset)

        Dim pElex As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pCptCol As Collection = New Collection
        pElex = pFdset.NextFeature
        While Not (pElex Is Nothing)
            pCptCol.Add(pElex)
            pElex = pFdset.NextFeature
        End While
        Dim pConCol As Collection = New Collection
        Dim tPolyLine As ESRI.ArcGIS.Geometry.IPolyline
        Dim aFeatures() As ESRI.ArcGIS.Geodatabase.IFeature
        If pCptCol.Count > 1 Then
            ' 2009-07-21 It may be possible that not all features that enter or
            ' exit the our specific point are returned by the select query. 
            ' Thus, it is safer to look for those that do according to the
            ' coordinates of each line's from/to point.
            Dim bComparePointLocations As Boolean
            For Each pElex In pCptCol
                tPolyLine = pElex.Shape
                With tPolyLine
                    bComparePointLocations = ComparePointLocations(.ToPoint, pPoint)
                End With
                If bComparePointLocations Then
                    pConCol.Add(pElex)
                End If
            Next pElex
        Else
            ' It means that there is only one segment connected to the
            ' point. This can happen if it is a divide (divides have no 
            ' upper/lower termination). It can also happen if there is 
            ' no Not-Contiguous field or there is a barrier.
            ReDim aFeatures(0)
            aFeatures(0) = pCptCol.Item(1)
            IdentifyUpperLower = aFeatures
            GoTo QExit
        End If

        ' Only the first incoming segment's to-node id is used, and the outgoing segment is
        ' searched for only within the touching selection; if nothing there matches, the last
        ' array element is Nothing.
        pElex = pConCol.Item(1)
        Dim lTnd As Integer
        lTnd = CInt(pElex.Value(lTpx))

        Dim pNxFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
        pNxFlt.WhereClause = "FROMPT = " & lTnd
        pSnSet.Search(pNxFlt, False, pFdset)
        pElex = pFdset.NextFeature

        Dim lReC As Integer
        lReC = pConCol.Count
        ' ReDim to the count gives count + 1 slots: indexes 0 to count - 1 take the incoming
        ' segments in collection order, and the top slot holds the outgoing one.
        ReDim aFeatures(lReC)
        aFeatures(lReC) = pElex
        lReC = 0
        For Each pElex In pConCol
            aFeatures(lReC) = pElex
            lReC = lReC + 1
        Next pElex
        IdentifyUpperLower = aFeatures

        pNxFlt = Nothing
QExit:
        pElex = Nothing
        tPolyLine = Nothing
        pSptFlt = Nothing
        pFdset = Nothing
        pCptCol = Nothing
        pConCol = Nothing
        pSnSet = Nothing
        pDset = Nothing
        Exit Function
L1:
        MsgBox("error in identify upper/lower " + Err.Description)
    End Function

    ''' <summary>
    ''' Adds up field lSedFieldIndex over every feature whose culvert field equals lCulvert, skipping
    ''' null values. The result is 0 when none match and also after an error.
    ''' </summary>
    Public Function SumUpSed(ByRef pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, _
                             ByRef lSedFieldIndex As Integer, ByRef sCulFieldName As String, _
                             ByRef lCulvert As Integer) As Double
        ' The numeric labels below feed Erl, which the handler reports so the message names the
        ' last labelled step reached.
        On Error GoTo lh
1:      Dim dSum As Double
2:      Dim pFcs As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pElex As ESRI.ArcGIS.Geodatabase.IFeature
3:      Dim pQFlt As ESRI.ArcGIS.Geodatabase.IQueryFilter = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
4:      pQFlt.WhereClause = sCulFieldName & " = " & lCulvert
5:
6:      pFcs = pFeatClass.Search(pQFlt, False)
7:
8:      pElex = pFcs.NextFeature
9:      While Not (pElex Is Nothing)
10:         If Not IsDBNull(pElex.Value(lSedFieldIndex)) Then dSum = dSum + pElex.Value(lSedFieldIndex)
11:         pElex = pFcs.NextFeature
12:
        End While
13:     Return dSum
lh:
        MsgBox("error in SumUpSed Line " & GetErrorLineNumberString(Erl()) & " " & Err.Number)
    End Function

    ''' <summary>
    ''' Both values must convert to Double, and nothing is stored here, so the caller has to call
    ''' Store on pReceiver.
    ''' </summary>
    Public Sub SumAttrib(ByRef pReceiver As ESRI.ArcGIS.Geodatabase.IFeature, _
                         ByRef pContributor As ESRI.ArcGIS.Geodatabase.IFeature, _
                         ByRef lFieldIndex As Integer)
        Dim dReceiver As Double
        dReceiver = pReceiver.Value(lFieldIndex)
        pReceiver.Value(lFieldIndex) = dReceiver + pContributor.Value(lFieldIndex)
    End Sub

    ''' <summary>
    ''' Gives pReceiver a length-proportional share of pOriginal's value and leaves the rest on
    ''' pOriginal, so the two add up to the old value. Example: a value of 10 with lengths of 30 and
    ''' 120 gives 2.5 to the receiver and leaves 7.5. pOriginal's length must be nonzero, and
    ''' neither feature is stored.
    ''' </summary>
    Public Sub SplitAttrib(ByRef pReceiver As ESRI.ArcGIS.Geodatabase.IFeature, _
                           ByRef pOriginal As ESRI.ArcGIS.Geodatabase.IFeature, _
                           ByRef lFieldIndex As Integer)
        Dim pRcv As ESRI.ArcGIS.Geometry.IPolyline
        Dim pOri As ESRI.ArcGIS.Geometry.IPolyline
        Dim dValue As Double
        pRcv = pReceiver.Shape
        pOri = pOriginal.Shape
        dValue = pOriginal.Value(lFieldIndex)
        pReceiver.Value(lFieldIndex) = dValue * pRcv.Length / pOri.Length
        pOriginal.Value(lFieldIndex) = dValue - pReceiver.Value(lFieldIndex)

        pRcv = Nothing
        pOri = Nothing
    End Sub

    ''' <summary>
    ''' Gives each line end that lies on the point feature a new node id. lMaxPointId is ByRef and
    ''' advances once per matching end, and the new maximum is also returned. Example: starting from
    ''' 50 with both ends matching, the from-point gets 51, the to-point gets 52, and 52 is
    ''' returned.
    ''' </summary>
    Public Function DisconnectNodes(ByRef pLineFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                                    ByRef pPointFeature As ESRI.ArcGIS.Geodatabase.IFeature, _
                                    ByRef lFpx As Integer, ByRef lTpx As Integer, _
                                    ByRef lMaxPointId As Integer) As Integer

        Dim pPolyline As ESRI.ArcGIS.Geometry.IPolyline
        Dim pOutletPoint As ESRI.ArcGIS.Geometry.IPoint
        Dim pTestPoint As ESRI.ArcGIS.Geometry.IPoint
        pPolyline = pLineFeature.Shape
        pOutletPoint = pPointFeature.Shape

        pTestPoint = pPolyline.FromPoint
        If ComparePointLocations(pOutletPoint, pTestPoint) Then
            pLineFeature.Value(lFpx) = lMaxPointId + 1
            pLineFeature.Store()
            lMaxPointId = lMaxPointId + 1
        End If

        pTestPoint = pPolyline.ToPoint
        If ComparePointLocations(pOutletPoint, pTestPoint) Then
            pLineFeature.Value(lTpx) = lMaxPointId + 1
            pLineFeature.Store()
            lMaxPointId = lMaxPointId + 1
        End If
        Return lMaxPointId
    End Function

End Module
