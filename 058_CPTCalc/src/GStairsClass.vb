' Computes bill-of-quantity values for a Revit stairs element. Calc sets position values and then
' runs CalcGStairs, which merges the stair geometry into one solid, measures face areas through
' CaseOutsideSurface, and sums the volumes of the stair's supports, runs and landings in cubic
' metres. It then orders the quota names for the element type with OrderCountItem and builds one
' CalcResult per name from those volumes. The MBMJ name is expanded by GetXsPly into one result
' per configured coefficient. The keyed collections go on to the shared result methods only when
' PubModule.isQDDERule is set.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports ElevationLib

''' <summary>
''' Stairs calculator used through the Calc override of BaseGraphy; it reads the element from curEle
''' and the type name from CurType.
''' </summary>
Public Class GStairsClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 971

    ''' <summary>
    ''' The order is fixed: SetPosValue(True) runs before CalcGStairs.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcGStairs()
    End Sub

    Private Sub CalcGStairs()
        Dim pajuC = -1, centerC = -1
        Dim txCode = String.Empty, oldTxCode = ""
        GetTQD(curEle, "", pajuC, centerC, txCode, oldTxCode)

        Dim txArr = IsMs(txCode)

        '自定义名称定义
        Dim colClassName = GetClassnameCount(CurType)
        Dim colQDResult As New Collection()
        Dim colItemResult As New Collection()

        ' Geometry is requested at Fine detail first, and Medium is tried only when that returns
        ' Nothing; either result is merged into one solid before measuring.
        Dim solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then
            solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Medium)
        End If
        Dim unionSolid = Intersect.GetUnionSolid(solids)
        '边缘面积
        Dim sideArea As Double = 0
        '上下面积
        Dim topArea As Double = 0
        Dim bottomArea As Double = 0

        ' With the arguments in this order, faces classed as outside go to bottomArea and the rest
        ' go to topArea, both still in square feet.
        CaseOutsideSurface(unionSolid, bottomArea, topArea)

        ' Square feet become square metres by 0.3048² = 0.09290304, so 10 ft² becomes 0.929 m²
        ' after rounding to three places with halves away from zero.
        bottomArea = Math.Round(bottomArea * 0.3048 * 0.3048, 3, MidpointRounding.AwayFromZero)
        topArea = Math.Round(topArea * 0.3048 * 0.3048, 3, MidpointRounding.AwayFromZero)

        '边缘面积
        For Each sideFace As Face In unionSolid.Faces
            Dim normal = sideFace.ComputeNormal(New UV(0.5, 0.5))
            ' A face whose normal at its parameter midpoint points straight up or down, within
            ' PRECISION, counts as horizontal and is left out of the side total; a curved face is
            ' judged by that single sample.
            If Math.Abs(normal.Z - 1) < PRECISION OrElse Math.Abs(normal.Z + 1) < PRECISION Then
                Continue For
            Else
                sideArea += sideFace.Area * 0.3048 * 0.3048
            End If
        Next

        '楼梯梁体积 (ft3 to m3)
        Dim stairsSupportsVolume As Double = 0

        '楼梯段与休息平台体积
        Dim stairsRunVolume As Double = 0

        ' Supports, runs and landings are each merged into one solid per sub-element, and a
        ' sub-element with no solid adds nothing. Cubing 0.3048 converts ft³ to m³, so 2 ft³ gives
        ' about 0.0566 m³.
        If DirectCast(curEle, Stairs).GetStairsSupports() IsNot Nothing Then
            For Each eleSupportId In DirectCast(curEle, Stairs).GetStairsSupports()
                Dim thisSupportSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(PubModule.m_doc.GetElement(eleSupportId), False, ViewDetailLevel.Fine))
                If thisSupportSolid IsNot Nothing Then
                    stairsSupportsVolume += thisSupportSolid.Volume * 0.3048 * 0.3048 * 0.3048
                End If
            Next
        End If

        If DirectCast(curEle, Stairs).GetStairsRuns() IsNot Nothing Then
            For Each eleRunId In DirectCast(curEle, Stairs).GetStairsRuns()
                Dim thisStairsRunSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(PubModule.m_doc.GetElement(eleRunId), False, ViewDetailLevel.Fine))
                If thisStairsRunSolid IsNot Nothing Then
                    stairsRunVolume += thisStairsRunSolid.Volume * 0.3048 * 0.3048 * 0.3048
                End If
            Next
        End If

        ' Landing volume is added to stairsRunVolume, so the 钢筋01, HLTTJ and MBMJ totals cover
        ' runs and landings together.
        If DirectCast(curEle, Stairs).GetStairsLandings() IsNot Nothing Then
            For Each eleLandingId In DirectCast(curEle, Stairs).GetStairsLandings()
                Dim thisStairsLandingSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(PubModule.m_doc.GetElement(eleLandingId), False, ViewDetailLevel.Fine))
                If thisStairsLandingSolid IsNot Nothing Then
                    stairsRunVolume += thisStairsLandingSolid.Volume * 0.3048 * 0.3048 * 0.3048
                End If
            Next
        End If


        '特征
        Dim file = CurType
        Dim fileName = String.Empty
        Dim characteristic As String = ""
        ' The characteristic text is built in three steps in this order: element characteristics,
        ' then the type's CptDetailRemark value, then annotations.
        AddCharacteristic(curEle, characteristic)

        '加入了类型 特征可以取到 族与类型的值
        Dim CptRemarks = RevitLib.RevitDBOClass.GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId), "CptDetailRemark", PubModule.m_doc)
        AddCharacteristic("CptDetailRemark", CptRemarks, characteristic)
        '添加注释
        AddAnnotation(curEle, characteristic)

        ' OrderCountItem replaces colClassName by reference. It puts 模板 and 单元模板boq first and
        ' drops repeated names, so the keyed Add calls below never meet a duplicate key, which
        ' Collection.Add would reject.
        OrderCountItem(colClassName)
        '循环定额名称，分配对应的工程量
        For Each cname As String In colClassName
            ' Each quota name gets a fresh result that carries the shared characteristic and a
            ' remark looked up for that name.
            Dim countResult As New CptLib.CalcResult With {.characteristic = characteristic, .remark = GetRemark(curEle, curValue.cptClass, cname)}
            Dim calcItemResult As New CptLib.CalcResult
            calcItemResult.characteristic = characteristic
            calcItemResult.remark = GetRemark(curEle, curValue.cptClass, cname)
            Dim checkContentList As New Collection
            Select Case cname
                Case GJSL
                    ' A name whose volume is zero is skipped, so nothing is stored under that key.
                    If stairsSupportsVolume = 0 Then
                        Continue For
                    End If
                    countResult.formula = CTDbl(stairsSupportsVolume) & "*" & SteelweightRatio
                    ' The formula shows the volume times SteelweightRatio, while the result
                    ' multiplies by 7.85; for example, 0.5 m³ of supports gives 3.925.
                    countResult.result = stairsSupportsVolume * 7.85

                    GetDedectionsCheckContent(curEle, checkContentList, CurType, cname, countResult)
                    colQDResult.Add(countResult, cname)
                    colItemResult.Add(countResult, cname)
                Case 钢筋01
                    If stairsRunVolume = 0 Then
                        Continue For
                    End If
                    countResult.formula = CTDbl(stairsRunVolume) & "*" & SteelweightRatio
                    countResult.result = stairsRunVolume * 7.85

                    GetDedectionsCheckContent(curEle, checkContentList, CurType, cname, countResult)
                    colQDResult.Add(countResult, cname)
                    colItemResult.Add(countResult, cname)
                Case HLTTJ
                    If (stairsSupportsVolume + stairsRunVolume) = 0 Then
                        Continue For
                    End If
                    ' Concrete volume is supports plus runs and landings, for example 0.2 + 1.3 =
                    ' 1.5 m³.
                    countResult.formula = CTDbl(stairsRunVolume + stairsSupportsVolume)
                    countResult.result = (stairsRunVolume + stairsSupportsVolume)

                    GetDedectionsCheckContent(curEle, checkContentList, CurType, cname, countResult)
                    colQDResult.Add(countResult, cname)
                    colItemResult.Add(countResult, cname)
                Case MBMJ
                    Dim quConditionResults As New Collection
                    Dim itemConditionResults As New Collection

                    If (stairsSupportsVolume + stairsRunVolume) = 0 Then
                        Continue For
                    End If
                    countResult.formula = CTDbl(stairsSupportsVolume + stairsRunVolume)
                    countResult.result = (stairsSupportsVolume + stairsRunVolume)

                    ' GetXsPly files qdAdd products into its fifth argument and itemAdd products
                    ' into its fourth. Adding itemConditionResults to colQDResult therefore puts
                    ' the qdAdd entries on the QD side. Each entry stored here is a nested
                    ' Collection rather than a CalcResult.
                    GetXsPly(cname, countResult, countResult, quConditionResults, itemConditionResults)

                    colQDResult.Add(itemConditionResults, cname)
                    colItemResult.Add(quConditionResults, cname)
            End Select
        Next
        ' Results are passed on only under the QD/DE rule; otherwise the collections built above
        ' go no further.
        If PubModule.isQDDERule Then
            GetItemResult(colQDResult, Mode.ZDYDE)
            GetItemResult(colItemResult, Mode.ZDYQD)
            GetQDResult(colQDResult, colItemResult)
            GetEnterpriseResult(colItemResult)
        End If
    End Sub

    ''' <summary>
    ''' Sorts each non-horizontal face of the solid by casting six 1000-ft rays from its midpoint
    ''' along the face's own axes and normal. It counts the rays that pass through material off the
    ''' face: up to three adds the face area to ousideArea, and four or more adds it to minArea.
    ''' Horizontal faces go to neither total. Areas are added in internal units, so the caller must
    ''' start the totals at zero and convert them.
    ''' </summary>
    Public Sub CaseOutsideSurface(ByVal solid As Solid, ByRef ousideArea As Double, ByRef minArea As Double)
        For Each curFace As Face In solid.Faces
            Dim normal = curFace.ComputeNormal(New UV(0.5, 0.5))
            If Math.Abs(normal.Z - 1) < PRECISION OrElse Math.Abs(normal.Z + 1) < PRECISION Then
                Continue For
            End If
            Dim faceBoundingBoxUV = curFace.GetBoundingBox()
            Dim boundingBoxUV = faceBoundingBoxUV
            Dim paramUV As UV = (boundingBoxUV.Max + boundingBoxUV.Min) / 2
            Dim faceNormal As XYZ = curFace.ComputeNormal(paramUV)
            Dim pt As XYZ = curFace.Evaluate(paramUV)
            Dim longestLine As Line = Nothing
            '获取平面内最长线
            For Each edgeArr As EdgeArray In curFace.EdgeLoops
                For Each curEdge As Edge In edgeArr
                    If TypeOf curEdge.AsCurve Is Line Then
                        If longestLine Is Nothing OrElse longestLine.Length < curEdge.AsCurve.Length Then
                            longestLine = curEdge.AsCurve
                        End If
                    End If
                Next
            Next
            Dim xDirec As XYZ = Nothing
            ' With no straight edge, x falls back to normal × Z, or to normal × X when the normal
            ' is parallel to Z and the first product is near zero.
            If longestLine Is Nothing Then
                xDirec = faceNormal.CrossProduct(XYZ.BasisZ)
                If xDirec.GetLength < PRECISION Then
                    xDirec = faceNormal.CrossProduct(XYZ.BasisX)
                End If
            Else
                xDirec = longestLine.Direction.Normalize
            End If
            xDirec = xDirec.Normalize
            Dim yDirec As XYZ = faceNormal.CrossProduct(xDirec)

            Dim lines As New List(Of Line) From {
                Line.CreateBound(pt, pt + 1000 * xDirec),
                Line.CreateBound(pt, pt + 1000 * yDirec),
                Line.CreateBound(pt, pt + 1000 * faceNormal),
                Line.CreateBound(pt, pt - 1000 * xDirec),
                Line.CreateBound(pt, pt - 1000 * yDirec),
                Line.CreateBound(pt, pt - 1000 * faceNormal)}
            Dim intersectCount As Integer = 0
            For Each sLine In lines
                Try
                    ' Only the parts of the ray that lie inside the solid are returned.
                    Dim pts As SolidCurveIntersection = solid.IntersectWithCurve(sLine, New SolidCurveIntersectionOptions With {.ResultType = SolidCurveIntersectionMode.CurveSegmentsInside})
                    If pts IsNot Nothing AndAlso pts.SegmentCount > 0 Then
                        For Each ptLine As Line In pts
                            '判断 点在面上 这个不好判断
                            If Not curFace.Intersect(ptLine) = SetComparisonResult.Subset Then
                                intersectCount += 1
                                Exit For
                            Else
                                Dim startP As XYZ = ptLine.GetEndPoint(0)
                                Dim endP As XYZ = ptLine.GetEndPoint(1)
                                Dim startuv = curFace.Project(startP)
                                If startuv Is Nothing Then
                                    intersectCount += 1
                                    Exit For
                                End If
                                Dim enduv = curFace.Project(endP)
                                If enduv Is Nothing Then
                                    intersectCount += 1
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try
            Next
            ' For example, if four of the six rays hit material the count is 4 and the face goes
            ' to minArea, while a face with three hits goes to ousideArea.
            If intersectCount <= 3 Then
                ousideArea += curFace.Area
            Else
                minArea += curFace.Area
            End If
        Next
    End Sub

    ''' <summary>
    ''' Expands one result by the coefficients GetItemAddValue returns for countItem and 乘系数. Both
    ''' lists hold pairs read with step 2: the coefficient sits at an odd 1-based index and its key
    ''' at the next. For example, qdAdd = {1.2, k} turns formula "3.5" with result 3.5 into
    ''' "3.5*1.2" with result 4.2, stored under k. The products are made on Copy results rather than
    ''' on the inputs.
    ''' </summary>
    Protected Sub GetXsPly(ByVal countItem As String, ByRef calcResult As CptLib.CalcResult, ByRef calcItemResult As CptLib.CalcResult,
                            ByRef colQDValue As Collection, ByRef colItemValue As Collection)
        Dim itemAdd As Collection = Nothing
        Dim qdAdd As Collection = Nothing
        GetItemAddValue(CurType, countItem, 乘系数, qdAdd, itemAdd)
        ' qdAdd products go into colItemValue, and itemAdd products go into colQDValue.
        If qdAdd.Count <> 0 Then
            For qdIndex = 1 To qdAdd.Count Step 2
                Dim newCalcResult = calcResult.Copy
                newCalcResult.formula += "*" & qdAdd(qdIndex).ToString
                newCalcResult.result *= qdAdd(qdIndex)
                colItemValue.Add(newCalcResult, qdAdd(qdIndex + 1))
            Next
        End If
        If itemAdd.Count <> 0 Then
            For qdIndex = 1 To itemAdd.Count Step 2
                Dim newCalcResult = calcItemResult.Copy
                newCalcResult.formula += "*" & itemAdd(qdIndex).ToString
                newCalcResult.result *= itemAdd(qdIndex)
                colQDValue.Add(newCalcResult.Copy, itemAdd(qdIndex + 1))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Empty or Nothing input is left as it is. Otherwise the two template names are always placed
    ''' first, even when the input lacks them, and each input name follows once in its original
    ''' order.
    ''' </summary>
    Public Sub OrderCountItem(ByRef countItem As Collection)
        If countItem Is Nothing OrElse countItem.Count = 0 Then Exit Sub
        Dim colClassName As New Collection()
        ''管模之间需要获取一个完整的模板面积，所以需要加入一个模板名称在第一个位置
        colClassName.Add(模板, 模板)
        colClassName.Add(单元模板boq, 单元模板boq)
        For Each cname As String In countItem
            If Not colClassName.Contains(cname) Then
                colClassName.Add(cname, cname)
            End If
        Next
        countItem = colClassName
    End Sub

    ''' <summary>
    ''' Returns a total volume in cubic millimetres, at 304.8³ (about 28,316,847) per ft³. Solids
    ''' are merged one by one into the first; a merge that throws adds that solid's volume on its
    ''' own, and a merge result is kept only if its volume exceeds 0.01. The final merged volume is
    ''' added last. For example, a 1 ft³ merged solid plus a 0.5 ft³ solid that will not merge gives
    ''' about 42,475,270 mm³.
    ''' </summary>
    Public Shared Function GetUnionSolid(ByVal solids() As Solid) As Double
        If solids Is Nothing OrElse solids.Length = 0 Then Return 0
        ' First extract one solid to work with
        Dim uSolid As Solid = solids(0)
        Dim noneIntersectVolume As Double = 0
        If (Not (solids) Is Nothing) _
                    AndAlso (solids.Length > 0) Then
            For i As Integer = 1 To solids.Length - 1
                Dim ent As Solid = Nothing
                If TypeOf (solids(i)) Is Solid Then
                    ent = solids(i)
                End If
                If (Not (ent) Is Nothing) Then
                    Dim solid2 As Solid = Nothing
                    Try
                        ' We'll try the union, but the presence
                        ' of non-intersecting solids will cause
                        ' an exception to be thrown
                        solid2 = Intersect.GetUnionSolidNotTry(uSolid, ent)
                        If (Not (solid2) Is Nothing) AndAlso solid2.Volume > 0.01 Then uSolid = solid2
                    Catch ex As Exception
                        noneIntersectVolume += ent.Volume * 304.8 * 304.8 * 304.8
                    End Try
                End If
            Next
        End If
        noneIntersectVolume += uSolid.Volume * 304.8 * 304.8 * 304.8
        Return noneIntersectVolume
    End Function

End Class
