' Computes quantity results for a steel beam element in a Revit model: length, length times a type
' coefficient, surface areas, and volume. CalcGL unions the element's solids, uses
' CaseOutsideSurface to split face area into outer and inner parts, and then walks the type's
' quantity items. For each item it fills a quota collection and a bill collection, both keyed by
' item name. OrderCountItem must run before that loop so the length item is handled first.
' GetUnionSolid supplies the volume in cubic millimetres, and GetXsPly expands a volume into
' coefficient-scaled entries.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Imports ElevationLib.MemoryProperDataClass
Public Class GLClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 951
    ''' <summary>
    ''' SetPosValue(True) runs before CalcGL, which does all of the quantity work for curEle.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcGL()
    End Sub
    '钢梁
    Private Sub CalcGL()
        ' GetTQD fills these four ByRef values; of them only layerNode is used afterwards, when it
        ' is passed to IsMs.
        Dim valueNo As Integer = -1
        Dim ruleNo As Integer = -1
        Dim layerNode As String = String.Empty
        Dim standardpart As String = ""
        GetTQD(curEle, "", valueNo, ruleNo, layerNode, standardpart)
        IsMs(layerNode)
        ' Each name in countItem yields at most one entry under that name in each of the two
        ' result collections built below.
        Dim countItem As Collection = GetClassnameCount(CurType)
        '定额汇总集合
        Dim dedectionsCountItem As Collection = New Collection
        '清单汇总集合
        Dim qdCountItem As Collection = New Collection
        ' Fine detail is tried first, and Medium is used only when Fine returns Nothing.
        Dim solids As Solid() = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then
            solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Medium)
        End If
        Dim solid As Solid = Intersect.GetUnionSolid(solids)

        Dim area As Double = 0
        Dim innernalArea As Double = 0
        Dim outarea As Double = 0

        CaseOutsideSurface(solid, outarea, innernalArea)
        ' Revit areas are in square feet, and 0.3048² converts them to square metres; for example,
        ' 10 ft² becomes 0.92903 and rounds to 0.929.
        outarea = Math.Round(outarea * 0.3048 * 0.3048, 3, MidpointRounding.AwayFromZero)
        innernalArea = Math.Round(innernalArea * 0.3048 * 0.3048, 3, MidpointRounding.AwayFromZero)
        ' Unlike the two rounded parts, this total covers every face and is not rounded.
        For Each f As Face In solid.Faces
            area += f.Area * 0.3048 * 0.3048
        Next
        '特征
        Dim sybh As String = CurType
        Dim ls As String = String.Empty
        Dim lxgg As String = ""
        '特征一
        AddCharacteristic(curEle, lxgg)
        '特征二
        Dim lxggF1 As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), F1, m_doc)
        AddCharacteristic(F1, lxggF1, lxgg)
        '特征三
        AddAnnotation(curEle, lxgg)
        ' Reordering puts F4 first, so mainLen is already set when the F5 case multiplies it.
        OrderCountItem(countItem)
        '用来计算工程量的
        Dim mainLen As Double = 0
        For Each item As String In countItem
            ' Both collections are keyed by item, and Collection.Add throws on a duplicate key;
            ' OrderCountItem removes duplicates so this cannot happen.
            Dim calcResult As CptLib.CalcResult = New CptLib.CalcResult() With {.characteristic = lxgg, .remark = GetRemark(curEle, curValue.cptClass, item)}
            Dim calcItemResult As CptLib.CalcResult = New CptLib.CalcResult
            calcItemResult.characteristic = lxgg
            calcItemResult.remark = GetRemark(curEle, curValue.cptClass, item)
            Dim colMsg As New Collection
            Select Case item
                Case F4 '长度
                    ' A curve-based beam uses its location curve length in feet times 0.3048; for
                    ' example, 20 ft gives 6.096 m.
                    If TypeOf curEle.Location Is LocationCurve Then
                        Dim lc = TryCast(curEle.Location, LocationCurve)
                        mainLen = lc.Curve.Length * 0.3048
                    Else
                        Dim solid1 As Solid = Nothing
                        solid1 = Intersect.GetUnionSolid(solids)
                        Dim mSolid As Solid = solid1

                        Dim curveList As New List(Of Curve)
                        ' Without a location curve, the length is the sum of the midline curves
                        ' that GetMidLine2 extracts from the union solid.
                        Dim mcurv As List(Of Curve) = GetMidLine2(mSolid, curveList)
                        For Each c As Curve In mcurv
                            mainLen += c.Length * 0.3048
                        Next
                    End If
                    calcResult.formula = CTDbl(mainLen)
                    calcResult.result = mainLen
                    ' Only the F4 and F3 items go through GetDedectionsCheckContent.
                    GetDedectionsCheckContent(curEle, colMsg, CurType, item, calcResult)
                    dedectionsCountItem.Add(calcResult, item)
                    qdCountItem.Add(calcResult, item)
                Case F5
                    ' The type parameter acts as a multiplier; an empty or non-numeric value
                    ' leaves it at 1.0. For example, mainLen 6.096 with "2.5" gives 15.24.
                    Dim zkzSx As String = RevitLib.RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), HLG_ZKRGG, m_doc)
                    Dim zkzll = 1.0
                    If IsNumeric(zkzSx) Then
                        zkzll = CDbl(zkzSx)
                    End If

                    calcResult.formula = ZSYS + CTDbl(mainLen) + JHYS + CStr(zkzll)
                    calcResult.result = mainLen * zkzll
                    dedectionsCountItem.Add(calcResult, item)
                    qdCountItem.Add(calcResult, item)
                Case F10 '表面积
                    calcResult.formula = HLG_HNTRZMJ + CTDbl(area)
                    calcResult.result = area

                    dedectionsCountItem.Add(calcResult, item)
                    qdCountItem.Add(calcResult, item)
                Case F_NZ
                    ' outarea holds only the faces that CaseOutsideSurface classified as outside.
                    calcResult.formula = HLG_HNTDSN + CTDbl(outarea)
                    calcResult.result = outarea

                    dedectionsCountItem.Add(calcResult, item)
                    qdCountItem.Add(calcResult, item)
                Case F3 '体积
                    ' GetUnionSolid returns cubic millimetres, and dividing by 1000 three times
                    ' gives m³; 1 ft³ is 28,316,846.592 mm³, or about 0.0283 m³. A zero volume
                    ' skips the item, so no entry is added.
                    Dim joinSize As Double = GetUnionSolid(solids)
                    If joinSize = 0 Then Continue For
                    calcResult.formula = CTDbl(joinSize / 1000 / 1000 / 1000)
                    calcResult.result = joinSize / 1000 / 1000 / 1000

                    GetDedectionsCheckContent(curEle, colMsg, CurType, item, calcResult)
                    dedectionsCountItem.Add(calcResult, item)
                    qdCountItem.Add(calcResult, item)
                Case F_CT
                    ' innernalArea is the remainder of the faces, those that more than three rays
                    ' classified as inner.
                    calcResult.formula = HLG_HNTz11 + CTDbl(innernalArea)
                    calcResult.result = innernalArea
                    dedectionsCountItem.Add(calcResult, item)
                    qdCountItem.Add(calcResult, item)
                Case F_XS
                    Dim colAllXsPly As New Collection
                    Dim colAllXsSzPly As New Collection
                    ' The volume is the same as for F3, but GetXsPly expands it by coefficients.
                    ' The quota collection receives the XsTabZ-based entries and the bill
                    ' collection the XsTab-based ones, each stored under F_XS as a Collection
                    ' rather than a CalcResult.
                    Dim joinSize As Double = GetUnionSolid(solids)
                    If joinSize = 0 Then Continue For
                    calcResult.formula = CTDbl(joinSize / 1000 / 1000 / 1000)
                    calcResult.result = joinSize / 1000 / 1000 / 1000
                    GetXsPly(item, calcResult, calcResult, colAllXsPly, colAllXsSzPly)
                    dedectionsCountItem.Add(colAllXsSzPly, item)
                    qdCountItem.Add(colAllXsPly, item)
                Case Else
            End Select
        Next
        ' Aggregation runs only under isQDDERule; otherwise the collected results are not passed
        ' on.
        If PubModule.isQDDERule Then
            GetItemResult(dedectionsCountItem, Mode.ZDYDE)
            GetItemResult(qdCountItem, Mode.ZDYQD)
            GetQDResult(dedectionsCountItem, qdCountItem)
            GetEnterpriseResult(qdCountItem)
        End If
    End Sub
    ''' <summary>
    ''' Areas stay in square feet and are added to the incoming ByRef values, which are not reset
    ''' here.
    ''' </summary>
    Public Sub CaseOutsideSurface(solid As Solid, ByRef ousideArea As Double, ByRef minArea As Double)
        For Each f As Face In solid.Faces
            '获得面的中点
            Dim bbox As BoundingBoxUV = f.GetBoundingBox()
            ' The point is the centre of the face's parameter box, which need not lie inside the
            ' face's trimmed boundary.
            Dim uv As UV = (bbox.Max + bbox.Min) / 2
            Dim normal As XYZ = f.ComputeNormal(uv)
            Dim ori As XYZ = f.Evaluate(uv)
            '找到面的一个边
            Dim edgeCross As Line = Nothing
            ' Picks the longest straight edge across all of the face's loops; curved edges are
            ' ignored.
            For Each eg As EdgeArray In f.EdgeLoops
                For Each ei As Edge In eg
                    Dim e As Curve = ei.AsCurve
                    If TypeOf e Is Line Then
                        If edgeCross Is Nothing OrElse edgeCross.Length < e.Length Then
                            edgeCross = CType(e, Line)
                        End If
                    End If
                Next
            Next
            '创建观察的方向
            Dim dirCross As XYZ = Nothing
            ' With no straight edge, normal × Z is used, or normal × X when the normal is nearly
            ' vertical and the first product is shorter than PRECISION.
            If edgeCross Is Nothing Then
                dirCross = normal.CrossProduct(XYZ.BasisZ)
                If dirCross.GetLength < PRECISION Then dirCross = normal.CrossProduct(XYZ.BasisX)
            Else
                dirCross = edgeCross.Direction.Normalize
            End If
            dirCross = dirCross.Normalize
            ' dirCross, dirCrossVertical and normal form three perpendicular axes, and a 1000-foot
            ' ray is cast along each one in both senses.
            Dim dirCrossVertical As XYZ = normal.CrossProduct(dirCross)
            '创建六个方向的线进行判断
            Dim lines As List(Of Line) = New List(Of Line) From
            {
                Line.CreateBound(ori, ori + 1000 * dirCross),
                Line.CreateBound(ori, ori + 1000 * dirCrossVertical),
                Line.CreateBound(ori, ori + 1000 * normal),
                Line.CreateBound(ori, ori - 1000 * dirCross),
                Line.CreateBound(ori, ori - 1000 * dirCrossVertical),
                Line.CreateBound(ori, ori - 1000 * normal)
            }
            ' Each ray adds at most 1 to count, because every increment is followed by Exit For;
            ' count therefore runs from 0 to 6.
            Dim count As Integer = 0
            For Each line1 As Line In lines
                Try
                    ' Only the segments lying inside the solid are returned. Any exception is
                    ' swallowed, and that ray then adds nothing.
                    Dim curveIntersection As SolidCurveIntersection = solid.IntersectWithCurve(line1, New SolidCurveIntersectionOptions() With {.ResultType = SolidCurveIntersectionMode.CurveSegmentsInside})
                    If curveIntersection IsNot Nothing AndAlso curveIntersection.SegmentCount > 0 Then
                        For Each line2 As Line In curveIntersection
                            '如果包含搜索线的方向就跳出不计算面积
                            If f.Intersect(line2) <> SetComparisonResult.Overlap Then
                                count += 1
                                Exit For
                            End If
                            Dim ori1 = line2.GetEndPoint(0)
                            Dim ori2 = line2.GetEndPoint(1)
                            ' A ray also counts when either endpoint of a segment does not project
                            ' onto the face.
                            If f.Project(ori1) Is Nothing Then
                                '假如不在面内不再计算跳出
                                count += 1
                                Exit For
                            End If
                            If f.Project(ori2) Is Nothing Then
                                '假如不在面内不再计算跳出
                                count += 1
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try
            Next
            ' With 0 to 3 counted rays the face is outside; with 4 to 6 it is inner. For example,
            ' 4 rays put the face's area in minArea.
            If count <= 3 Then
                ousideArea += f.Area
            Else
                minArea += f.Area
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds one copy of a result for each coefficient returned by GetItemAddValue, with the
    ''' formula extended and the result multiplied.
    ''' </summary>
    Protected Sub GetXsPly(countItem As String, ByRef calcResult As CptLib.CalcResult, ByRef calcItemResult As CptLib.CalcResult, ByRef colQDValue As Collection, ByRef colItemValue As Collection)
        Dim XsTab, XsTabZ As Collection
        XsTab = Nothing
        XsTabZ = Nothing
        ' Both tables are flat, 1-based lists of pairs: the coefficient in the odd position,
        ' followed by the key it is stored under.
        Call GetItemAddValue(CurType, countItem, QDXS, XsTabZ, XsTab)
        If XsTabZ.Count > 0 Then
            For iJhz = 1 To XsTabZ.Count Step 2
                ' For example, pair (1.05, "A") turns a result of 2 into 2.1 with JHYS + "1.05"
                ' appended, stored under "A"; a repeated key would make Add throw.
                Dim calcResultjhz As CptLib.CalcResult = calcResult.Copy
                calcResultjhz.formula += JHYS + XsTabZ(iJhz).ToString
                calcResultjhz.result *= CDbl(XsTabZ(iJhz))
                colItemValue.Add(calcResultjhz, CStr(XsTabZ(iJhz + 1)))
            Next
        End If
        If XsTab.Count > 0 Then
            For iJhz = 1 To XsTab.Count Step 2
                Dim calcResultjhz As CptLib.CalcResult = calcItemResult.Copy
                calcResultjhz.formula += JHYS + XsTab(iJhz).ToString
                calcResultjhz.result *= CDbl(XsTab(iJhz))
                colQDValue.Add(calcResultjhz.Copy, CStr(XsTab(iJhz + 1)))
            Next
        End If
    End Sub
    ''' <summary>
    ''' 将室外地坪软件项目标明的工程量提取到第一项 用来套定额 做为第一项汇总前的准备
    ''' </summary>
    ''' <param name="countItem"></param>
    Public Sub OrderCountItem(ByRef countItem As Collection)
        ' Nothing or an empty collection is left unchanged.
        If countItem Is Nothing OrElse countItem.Count = 0 Then Return
        Dim coll As Collection = New Collection
        ' F4 and F13 always lead the list, even when the input does not contain them.
        coll.Add(F4, F4)
        coll.Add(F13, F13)
        For Each item As String In countItem
            ' The remaining items keep their original order, and repeats are dropped.
            If Not coll.Contains(item) Then coll.Add(item, item)
        Next
        ' Replaces the caller's collection reference.
        countItem = coll
    End Sub
    ''' <summary>
    ''' Returns the combined volume of the solids in cubic millimetres, 304.8³ per cubic foot.
    ''' </summary>
    Public Shared Function GetUnionSolid(solids() As Solid) As Double
        ' An empty or Nothing array gives 0, which callers treat as "skip this item".
        If solids Is Nothing OrElse solids.Length = 0 Then Return 0
        Dim join As Solid = solids(0)
        Dim joinVolume As Double = 0
        If solids IsNot Nothing AndAlso solids.Length > 0 Then
            Dim unionSolids As Solid = Nothing
            For i = 1 To solids.Length - 1
                Dim solid1 As Solid = Nothing
                ' Nothing entries fail the TypeOf test and are skipped.
                If TypeOf solids(i) Is Solid Then solid1 = solids(i)
                If solid1 IsNot Nothing Then
                    Try
                        unionSolids = Intersect.GetUnionSolidNotTry(join, solid1)
                        ' A union is kept only if its volume exceeds 0.01 ft³; otherwise solid1
                        ' adds nothing to the total.
                        If unionSolids IsNot Nothing AndAlso unionSolids.Volume > 0.01 Then
                            join = unionSolids
                        End If
                    Catch ex As Exception
                        '有几个不同的实体是无法求交集和并集的情况到时候再看
                        joinVolume += solid1.Volume * 304.8 * 304.8 * 304.8
                    End Try
                End If
            Next
        End If
        ' The accumulated join is added last, after all separately counted solids.
        joinVolume += join.Volume * 304.8 * 304.8 * 304.8
        Return joinVolume
    End Function

End Class
