' Computes quantity takeoff results for one Revit element by measuring its geometry and writing
' one result per count item of the current type. Calc runs CalcGZ, which reads solids (Fine
' detail, then Medium), unions them, sums side-face areas, and uses CaseOutsideSurface to split
' side faces into outside and penetrated area. Count items are reordered by OrderCountItem and
' then handled in a Select Case; each fills a CalcResult keyed by item name in two collections.
' GetXsPly turns one volume into distance-scaled variants, and GetUnionSolid gives the combined
' volume in cubic millimetres.
Imports Autodesk.Revit.DB
Imports RevitLib.RevitDBOClass
Imports CptLib
Imports RevitLib
Imports ElevationLib
Imports BaseControlLib.MessageHelper
Public Class GZClass
    Inherits BaseGraphy
    Public Shared MFno As Integer = 950
    Public Overrides Sub Calc()
        SetPosValue(True)
        '计算工作
        CalcGZ()

    End Sub

    Private Sub CalcGZ()
        Dim tp As Integer = -1
        Dim ps As Integer = -1
        Dim tsTkjc = String.Empty
        Dim tkBZ = ""
        ' GetTQD fills tp, ps, tsTkjc and tkBZ ByRef, starting from -1 and empty strings.
        GetTQD(curEle, "", tp, ps, tsTkjc, tkBZ)
        Dim f As Boolean = IsMs(tsTkjc)
        Dim colCountItemValue As Collection = GetClassnameCount(MemoryProperDataClass.CurType)
        Dim colQDDEValue As New Collection()
        Dim colXMValue As New Collection()

        ' Medium detail is tried only when Fine yields Nothing; if both fail, the element produces
        ' no results at all.
        Dim solids As Solid() = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        If solids Is Nothing Then
            solids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Medium)
        End If
        If solids Is Nothing Then
            Exit Sub
        End If
        ' The unioned solid is used for face measurements, while the raw solids array is kept for
        ' volume and height calculations below.
        Dim truesolid = Intersect.GetUnionSolid(solids)
        Dim totalArea As Double = 0.0
        Dim extArea As Double = 0
        Dim extHeight As Double = 0

        ' CaseOutsideSurface adds outside area into extHeight and penetrated area into extArea,
        ' both in square feet and from zero.
        CaseOutsideSurface(truesolid, extHeight, extArea)
        ' Multiplying twice by 0.3048 converts square feet to square metres, e.g. 10 ft² becomes
        ' 0.929 m² after rounding to three places.
        extHeight = Math.Round(extHeight * 0.3048 * 0.3048, 3, MidpointRounding.AwayFromZero)
        extArea = Math.Round(extArea * 0.3048 * 0.3048, 3, MidpointRounding.AwayFromZero)
        For Each face As Face In truesolid.Faces
            ' Faces whose normal at parameter point (0.5, 0.5) points straight up or down within
            ' PRECISION are skipped, so totalArea holds only side faces.
            If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                Continue For
            End If
            If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                Continue For
            End If
            totalArea += face.Area * 0.3048 * 0.3048
        Next

        Dim strmbb As String = MemoryProperDataClass.CurType
        Dim fdlb As String = String.Empty

        Dim result As String = ""
        ' The characteristic text is built once from the element, its type name parameter and its
        ' annotation, and is shared by every count item's result.
        AddCharacteristic(curEle, result)
        Dim cjmc As String = GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), "类型名称", PubModule.m_doc)
        AddCharacteristic("类型名称", cjmc, result)
        AddAnnotation(curEle, result)

        OrderCountItem(colCountItemValue)

        Dim sdl As Double = 0.0

        ' Every Add below uses countItem as the collection key, so a repeated item would throw;
        ' OrderCountItem removes duplicates first.
        For Each countItem As String In colCountItemValue
            Dim CalcResult As New CptLib.CalcResult()
            CalcResult.characteristic = result
            CalcResult.remark = GetRemark(curEle, curValue.cptClass, countItem)

            Dim calcItemResult As New CptLib.CalcResult()
            calcItemResult.characteristic = result
            calcItemResult.remark = GetRemark(curEle, curValue.cptClass, countItem)

            Dim colItemError As New Collection()
            Select Case countItem
                Case 室外地坪
                    ' sdl is set only in this branch and is reused by the 悬板 branch, which is why
                    ' OrderCountItem puts 室外地坪 first.
                    If TypeOf curEle.Location Is LocationCurve Then
                        ' Curve-based elements use their location curve length in metres, e.g. 20
                        ' ft gives 6.096.
                        sdl = DirectCast(curEle.Location, LocationCurve).Curve.Length * 0.3048
                    Else
                        Dim curSolid As Solid = Nothing
                        curSolid = Intersect.GetUnionSolid(solids)
                        Dim uz As Double
                        Dim nz As Double
                        If curSolid Is Nothing Then
                            curSolid = Intersect.GetUnionSolid(solids)
                            If curSolid Is Nothing Then
                                Continue For
                            End If
                        End If
                        ' Adding the bounding box transform origin Z turns local Max/Min Z into
                        ' model heights; a box from 0 to 10 ft gives sdl = 3.048 m.
                        uz = curSolid.GetBoundingBox.Max.Z + curSolid.GetBoundingBox.Transform.Origin.Z
                        nz = curSolid.GetBoundingBox.Min.Z + curSolid.GetBoundingBox.Transform.Origin.Z
                        sdl = (uz - nz) * 0.3048
                    End If

                    CalcResult.formula = CTDbl(sdl)
                    CalcResult.result = sdl
                    GetDedectionsCheckContent(curEle, colItemError, MemoryProperDataClass.CurType, countItem, CalcResult)
                    colQDDEValue.Add(CalcResult, countItem)
                    colXMValue.Add(CalcResult, countItem)
                Case 悬板
                    ' The width is read from the element's type; when it is not numeric, int1
                    ' stays 1 and the result equals sdl, e.g. sdl 6.096 with width 0.6 gives
                    ' 3.6576.
                    Dim MS As String = GetPropertyValue(PubModule.m_doc.GetElement(curEle.GetTypeId()), 室外散水宽度, PubModule.m_doc)
                    Dim int1 As Double = 1 '结果值
                    If IsNumeric(MS) Then
                        int1 = CType(MS, Double)
                    End If
                    CalcResult.formula = 悬板 & "=" & CTDbl(sdl) & "×" & int1
                    CalcResult.result = sdl * int1
                    colQDDEValue.Add(CalcResult, countItem)
                    colXMValue.Add(CalcResult, countItem)
                Case 栏板
                    CalcResult.formula = 栏板 & "=" & CTDbl(totalArea)
                    CalcResult.result = totalArea
                    colQDDEValue.Add(CalcResult, countItem)
                    colXMValue.Add(CalcResult, countItem)
                Case 暖气沟
                    ' GetUnionSolid returns cubic millimetres; dividing by 1000 three times gives
                    ' cubic metres, e.g. 1e9 mm³ becomes 1 m³. A zero volume skips the item.
                    Dim MS As Double = GetUnionSolid(solids)
                    If MS = 0 Then
                        Continue For
                    End If
                    CalcResult.formula = CTDbl(MS / 1000 / 1000 / 1000)
                    CalcResult.result = MS / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, colItemError, MemoryProperDataClass.CurType, countItem, CalcResult)
                    colQDDEValue.Add(CalcResult, countItem)
                    colXMValue.Add(CalcResult, countItem)
                Case 外墙面外
                    CalcResult.formula = 外墙面外 & "=" & CTDbl(extHeight)
                    CalcResult.result = extHeight
                    colQDDEValue.Add(CalcResult, countItem)
                    colXMValue.Add(CalcResult, countItem)
                Case 外墙面内
                    CalcResult.formula = 外墙面内 & "=" & CTDbl(extArea)
                    CalcResult.result = extArea
                    colQDDEValue.Add(CalcResult, countItem)
                    colXMValue.Add(CalcResult, countItem)
                Case 石砌
                    Dim colKGItemQD As New Collection()
                    Dim colKGItemDE As New Collection()
                    Dim MS As Double = GetUnionSolid(solids)
                    If MS = 0 Then
                        Continue For
                    End If
                    CalcResult.formula = CTDbl(MS / 1000 / 1000 / 1000)
                    CalcResult.result = MS / 1000 / 1000 / 1000
                    ' Here GetXsPly fills colKGItemQD from the de add values and colKGItemDE from
                    ' the plain add values, and these whole collections, not single CalcResults,
                    ' are stored under countItem.
                    GetXsPly(countItem, CalcResult, CalcResult, colKGItemQD, colKGItemDE) '通过增加项获取信达项

                    colQDDEValue.Add(colKGItemDE, countItem)
                    colXMValue.Add(colKGItemQD, countItem)
                Case Else
                    Continue For
            End Select
        Next
        ' Only under this rule flag are the collected results passed on; otherwise the computed
        ' values are dropped when the method ends.
        If PubModule.isQDDERule Then
            GetItemResult(colQDDEValue, Mode.ZDYDE)
            GetItemResult(colXMValue, Mode.ZDYQD)
            GetQDResult(colQDDEValue, colXMValue)

            GetEnterpriseResult(colXMValue)
        End If
    End Sub
    ''' <summary>
    ''' For each side face, six 1000-ft rays are cast from a point on the face along an in-plane
    ''' direction, its perpendicular and the normal, both signs. Rays whose inside segments meet the
    ''' face count toward segmentCount. Both ByRef totals are added to, never reset, so callers must
    ''' start them at zero.
    ''' </summary>
    Public Sub CaseOutsideSurface(solid As Solid, ByRef ousideArea As Double, ByRef minArea As Double)
        For Each face As Face In solid.Faces
            If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                Continue For
            End If

            If Math.Abs(face.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                Continue For
            End If

            Dim uvBox = face.GetBoundingBox()
            Dim uvMin = uvBox.Min
            Dim uvMax = uvBox.Max
            ' The middle of the face's UV bounding box serves as the ray origin and the point
            ' where the normal is taken.
            Dim uv = (uvMax + uvMin) / 2

            Dim normal = face.ComputeNormal(uv)
            Dim origin = face.Evaluate(uv)

            Dim edgeLine As Line = Nothing
            ' The longest straight edge across all loops gives the in-plane direction; edges that
            ' are not lines are ignored.
            For Each edgeArr As EdgeArray In face.EdgeLoops
                For Each edge As Edge In edgeArr '遍历所有边
                    '获取最长边为方向
                    If TypeOf (edge.AsCurve) Is Line Then
                        If edgeLine Is Nothing OrElse edgeLine.Length < edge.AsCurve.Length Then
                            edgeLine = TryCast(edge.AsCurve(), Line)
                        End If
                    End If
                Next
            Next

            Dim dir As XYZ = Nothing
            ' Without straight edges, normal × Z is used; if the normal is nearly vertical that
            ' product is almost zero, so X is used instead.
            If edgeLine Is Nothing Then
                dir = normal.CrossProduct(XYZ.BasisZ)
                If dir.GetLength() < PRECISION Then
                    dir = normal.CrossProduct(XYZ.BasisX)
                End If
            Else '有最长边的
                dir = edgeLine.Direction.Normalize()
            End If

            dir = dir.Normalize()
            Dim perp = normal.CrossProduct(dir) '得到垂直方向

            Dim lines As New List(Of Line) From {
                Line.CreateBound(origin, origin + dir * 1000),
                Line.CreateBound(origin, origin + perp * 1000),
                Line.CreateBound(origin, origin + normal * 1000),
                Line.CreateBound(origin, origin + -dir * 1000),
                Line.CreateBound(origin, origin + -perp * 1000),
                Line.CreateBound(origin, origin + -normal * 1000)
            }

            Dim segmentCount As Integer = 0
            For Each line As Line In lines
                Try
                    ' CurveSegmentsInside returns only the parts of the ray that lie inside the
                    ' solid.
                    Dim z = solid.IntersectWithCurve(line, New SolidCurveIntersectionOptions() With {
                            .ResultType = SolidCurveIntersectionMode.CurveSegmentsInside
                        })
                    If z IsNot Nothing AndAlso z.SegmentCount > 0 Then
                        ' Each ray adds at most one to segmentCount because of Exit For, so the
                        ' count runs from 0 to 6; touching the face or an endpoint that cannot be
                        ' projected onto it both count.
                        For Each curve As Line In z
                            If face.Intersect(curve) <> SetComparisonResult.Disjoint Then
                                segmentCount += 1
                                Exit For
                            End If

                            '延直线找相交点
                            Dim startPoint As XYZ = curve.GetEndPoint(0)
                            Dim endPoint As XYZ = curve.GetEndPoint(1)
                            Dim p1 = face.Project(startPoint)
                            If p1 Is Nothing Then
                                segmentCount += 1
                                Exit For
                            End If

                            Dim p2 = face.Project(endPoint)
                            If p2 Is Nothing Then
                                segmentCount += 1
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
            Next

            ' For example, two counted rays put the face's area into ousideArea, while four put it
            ' into minArea.
            If segmentCount <= 3 Then '只有大于3个相交点才不是外表面
                ousideArea += face.Area
            Else '有穿透就表示不算外表面面积
                minArea += face.Area
            End If
        Next
    End Sub

    ''' <summary>
    ''' GetItemAddValue fills each collection with pairs: a multiplier at an odd index and the
    ''' result key at the next index, hence Step 2. Each pair yields a copied result, e.g. result
    ''' 2.5 with multiplier 3 becomes 7.5 under that pair's key.
    ''' </summary>
    Protected Sub GetXsPly(countItem As String, ByRef calcResult As CptLib.CalcResult, ByRef calcItemResult As CptLib.CalcResult, ByRef colQDValue As Collection, ByRef colItemValue As Collection)

        Dim colPZCDItemAddValue As Collection = Nothing
        Dim colPZCDItemdeAddValue As Collection = Nothing
        GetItemAddValue(MemoryProperDataClass.CurType, countItem, "需水平运距", colPZCDItemAddValue, colPZCDItemdeAddValue)
        If colPZCDItemAddValue.Count <> 0 Then
            For iIndex = 1 To colPZCDItemAddValue.Count Step 2
                Dim calcRes As CptLib.CalcResult = calcResult.Copy
                calcRes.formula += "×远距离" + colPZCDItemAddValue(iIndex).ToString
                calcRes.result *= CDbl(colPZCDItemAddValue(iIndex))
                colItemValue.Add(calcRes, CStr(colPZCDItemAddValue(iIndex + 1)))
            Next
        End If
        If colPZCDItemdeAddValue.Count <> 0 Then
            For iIndex = 1 To colPZCDItemdeAddValue.Count Step 2
                Dim calcItaaa As CptLib.CalcResult = calcItemResult.Copy
                calcItaaa.formula += "×远距离" + colPZCDItemdeAddValue(iIndex).ToString
                calcItaaa.result *= CDbl(colPZCDItemdeAddValue(iIndex))
                colQDValue.Add(calcItaaa.Copy, CStr(colPZCDItemdeAddValue(iIndex + 1)))
            Next
        End If
    End Sub
    ''' <summary>
    ''' The rebuilt collection starts with 室外地坪 and 室外散水, even if the input lacked them, followed by
    ''' the remaining items in their original order. Each item is keyed by its own text so Contains
    ''' drops duplicates. A Nothing or empty input is left unchanged.
    ''' </summary>
    Public Sub OrderCountItem(ByRef countItem As Collection)
        If countItem Is Nothing OrElse countItem.Count = 0 Then
            Exit Sub
        End If

        Dim newCountItem As New Collection
        newCountItem.Add(室外地坪, 室外地坪)
        newCountItem.Add(室外散水, 室外散水)

        For Each itemStr As String In countItem
            If Not newCountItem.Contains(itemStr) Then
                newCountItem.Add(itemStr, itemStr)
            End If
        Next
        countItem = newCountItem
    End Sub

    ''' <summary>
    ''' Solids are merged one by one into the first; a union is kept only when its volume exceeds
    ''' 0.01 ft³. A solid whose union throws has its own volume added separately. Volumes convert
    ''' from ft³ to mm³ via 304.8³, so 1 ft³ gives 28,316,846.592.
    ''' </summary>
    Public Shared Function GetUnionSolid(solids As Solid()) As Double
        If solids Is Nothing Then
            Return 0.0
        End If
        Dim onesolid As Solid = solids(0)
        Dim temp = 0.0
        If solids IsNot Nothing AndAlso solids.Length > 0 Then
            For index As Integer = 1 To solids.Length - 1

                Dim mSolid As Solid = Nothing
                If solids(index) IsNot Nothing Then
                    mSolid = solids(index)
                End If
                If mSolid Is Nothing Then Continue For
                Try
                    Dim usolid = Intersect.GetUnionSolidNotTry(onesolid, mSolid)
                    If usolid IsNot Nothing AndAlso usolid.Volume > 0.01 Then
                        onesolid = usolid
                    End If
                Catch ex As Exception
                    temp += mSolid.Volume * 304.8 * 304.8 * 304.8
                End Try
            Next
        End If

        temp += onesolid.Volume * 304.8 * 304.8 * 304.8
        Return temp
    End Function

End Class
