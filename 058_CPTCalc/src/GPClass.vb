' Computes the quantity items for one Revit element: length, area, side surface area, volume and
' related derived values, each stored as a CalcResult with a formula text. CalcGP gathers the
' element's solids and unites them, then uses CaseOutsideSurface to split the non-horizontal face
' area into an outer part and an inner part. It orders the count items with OrderCountItem and
' fills two keyed collections, one per result set, for each item. GetUnionSolid supplies volumes
' in cubic millimetres, and GetXsPly multiplies a base result by the extra factors of a count
' item.
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports ElevationLib.MemoryProperDataClass
Imports RevitLib.RevitDBOClass
Imports System.text
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.UI.Selection
Imports CptLib.CalcResult


''' <summary>
''' Quantity calculator built on BaseGraphy; the base class drives it through Calc and supplies
''' curEle, CurType, m_doc and the helper methods used here.
''' </summary>
Public Class GPClass
    Inherits BaseGraphy

    Public Shared MFno As Integer = 961

    ''' <summary>
    ''' Sets the position value before CalcGP so the element data it reads is ready.
    ''' </summary>
    Public Overrides Sub Calc()
        SetPosValue(True)
        CalcGP()
    End Sub

    Private Sub CalcGP()
        Dim nType As Integer = -1     '构件分类
        Dim nLevel As Integer = -1
        Dim sLevel As String = String.Empty
        Dim sType As String = ""
        ' GetTQD fills the four variables by reference; of these, CalcGP only reads sLevel, which
        ' it passes to IsMs.
        GetTQD(curEle, "", nType, nLevel, sLevel, sType)
        IsMs(sLevel)
        Dim colKey As Collection = GetClassnameCount(CurType)
        Dim colResult As New Collection
        Dim colQDResult As New Collection
        ' Fine detail is tried first, and Medium is used only when Fine gives Nothing.
        Dim allSolids() As Solid = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine)
        If allSolids Is Nothing Then
            allSolids = CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Medium)
        End If
        Dim uniSolid As Solid = Intersect.GetUnionSolid(allSolids)

        '获取四件套结果
        Dim fourArea = 0.0
        ' muiArea collects outer side faces and mmuiArea collects inner side faces, both in square
        ' feet until converted below.
        Dim muiArea = 0.0
        Dim mmuiArea = 0.0

        If uniSolid IsNot Nothing Then
            CaseOutsideSurface(uniSolid, muiArea, mmuiArea)
        End If

        ' Revit areas are in square feet, so multiplying by 0.3048 squared gives square metres;
        ' for example, 10 ft² becomes 0.929 m² after rounding to three places.
        muiArea = Math.Round(muiArea * 0.3048 * 0.3048, 3, MidpointRounding.AwayFromZero)
        mmuiArea = Math.Round(mmuiArea * 0.3048 * 0.3048, 3, MidpointRounding.AwayFromZero)

        If uniSolid IsNot Nothing Then
            For Each curFace As Autodesk.Revit.DB.Face In uniSolid.Faces
                ' Faces whose normal at parameter (0.5, 0.5) points straight up or down are
                ' skipped, so fourArea holds only the side faces, in square metres.
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                    Continue For
                End If
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - -1) < PRECISION Then
                    Continue For
                End If
                fourArea += curFace.Area * 0.3048 * 0.3048
            Next
        End If

        Dim sChar As String = String.Empty
        sChar = ""
        AddCharacteristic(curEle, sChar)
        ' The material is read from the element's type, not the instance, and is appended to the
        ' characteristic text.
        Dim materials = GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), cptGangBanLan, m_doc)
        AddCharacteristic(cptGangBanLan, materials, sChar)
        AddAnnotation(curEle, sChar)
        ' The length item must come first because the area item below multiplies by CalLen, which
        ' only the length branch sets.
        OrderCountItem(colKey)
        '长度
        Dim CalLen As Double = 0.0
        For Each countItem As String In colKey
            Dim calcResult As New CalcResult With {.characteristic = sChar,
                                                   .remark = GetRemark(curEle, curValue.cptClass, countItem)}
            Dim calcItemResult As CalcResult = New CalcResult()
            calcItemResult.characteristic = sChar
            calcItemResult.remark = GetRemark(curEle, curValue.cptClass, countItem)
            Dim colDetection As New Collection

            Select Case countItem
                Case cptChangDu
                    If TypeOf curEle.Location Is LocationCurve Then
                        ' For a curve-based element the length is the location curve's length,
                        ' converted from feet to metres.
                        CalLen = CType(curEle.Location, LocationCurve).Curve.Length * 0.3048
                    Else
                        Dim bUnSol As Solid = Nothing
                        bUnSol = Intersect.GetUnionSolid(allSolids)

                        If bUnSol Is Nothing Then
                            bUnSol = Intersect.GetUnionSolid(allSolids)
                            If bUnSol Is Nothing Then
                                Continue For
                            End If
                        End If

                        ' Both Z values include the box transform's origin, which cancels in the
                        ' difference, so the length is the solid's vertical extent; for example, a
                        ' 10 ft tall box gives 3.048 m.
                        Dim Hight As Double = bUnSol.GetBoundingBox().Max.Z + bUnSol.GetBoundingBox().Transform.Origin.Z()
                        Dim Bottom As Double = bUnSol.GetBoundingBox().Min.Z + bUnSol.GetBoundingBox().Transform.Origin.Z()
                        CalLen = (Hight - Bottom) * 0.3048
                    End If

                    calcResult.formula = CTDbl(CalLen)
                    calcResult.result = CalLen
                    GetDedectionsCheckContent(curEle, colDetection, CurType, countItem, calcResult)

                    ' The count item is the key in both collections; the keys stay unique because
                    ' OrderCountItem removes duplicates, and Collection.Add throws on a repeated
                    ' key.
                    colResult.Add(calcResult, countItem)
                    colQDResult.Add(calcResult, countItem)
                Case cptmianji
                    Dim areas As String = RevitDBOClass.GetPropertyValue(m_doc.GetElement(curEle.GetTypeId), cptwgSumArea, m_doc)
                    ' When the type property is missing or not numeric, the factor stays 1.0, so
                    ' the area equals the length.
                    Dim sumArea As Double = 1.0
                    If (IsNumeric(areas)) Then
                        sumArea = CType(areas, Double)
                    End If
                    calcResult.formula = cptQkSum & CTDbl(CalLen) & cptChengZuoye & sumArea
                    calcResult.result = CalLen * sumArea



                    colResult.Add(calcResult, countItem)
                    colQDResult.Add(calcResult, countItem)
                Case cptQkSideLen
                    calcResult.formula = cptSideLen & CTDbl(fourArea)
                    calcResult.result = fourArea

                    colResult.Add(calcResult, countItem)
                    colQDResult.Add(calcResult, countItem)
                Case cptGpTiji
                    ' GetUnionSolid returns cubic millimetres, so dividing by 1000 three times
                    ' gives cubic metres; an empty or failed union gives 0, and the item is then
                    ' skipped.
                    Dim dVolume = GetUnionSolid(allSolids)
                    If dVolume = 0 Then
                        Continue For
                    End If
                    calcResult.formula = CTDbl(dVolume / 1000 / 1000 / 1000)
                    calcResult.result = dVolume / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, colDetection, CurType, countItem, calcResult)
                    colResult.Add(calcResult, countItem)
                    colQDResult.Add(calcResult, countItem)
                Case cptMuiArea

                    calcResult.formula = cptYuanSu & CTDbl(muiArea)
                    calcResult.result = muiArea


                    colResult.Add(calcResult, countItem)
                    colQDResult.Add(calcResult, countItem)
                Case cptMmuiArea

                    calcResult.formula = cptMmuiYuanSu & CTDbl(mmuiArea)
                    calcResult.result = mmuiArea


                    colResult.Add(calcResult, countItem)
                    colQDResult.Add(calcResult, countItem)
                Case cptXiangSuiJiGou
                    Dim colXS As New Collection
                    Dim colPLY As New Collection  '约束边缘箍筋
                    Dim dVolume = GetUnionSolid(allSolids)
                    If dVolume = 0 Then
                        Continue For
                    End If
                    calcResult.formula = CTDbl(dVolume / 1000 / 1000 / 1000)
                    calcResult.result = dVolume / 1000 / 1000 / 1000
                    ' The same volume result is passed as both base results, so the PLY and XS
                    ' entries start from one value; colPLY goes to the first result set and colXS
                    ' to the second.
                    GetXsPly(countItem, calcResult, calcResult, colXS, colPLY) '获取项目集额外信息
                    colResult.Add(colPLY, countItem)
                    colQDResult.Add(colXS, countItem)

            End Select
        Next

        ' The collected results are only passed on for aggregation when the rule flag is set.
        If PubModule.isQDDERule Then
            GetItemResult(colResult, Mode.ZDYDE)
            GetItemResult(colQDResult, Mode.ZDYQD)
            GetQDResult(colResult, colQDResult)
            GetEnterpriseResult(colQDResult)
        End If

    End Sub


    ''' <summary>
    ''' Each non-horizontal face is tested by casting six rays from its midpoint and counting the
    ''' rays that run through solid material away from the face; three or fewer count as outside and
    ''' add to ousideArea, while more count as inner and add to minArea.
    ''' </summary>
    Public Sub CaseOutsideSurface(ByVal solid As Solid, ByRef ousideArea As Double, ByRef minArea As Double)
        For Each curFace As Autodesk.Revit.DB.Face In solid.Faces
            '忽略所有上下法线方向上的面
            If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION Then
                Continue For
            End If
            If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - -1) < PRECISION Then
                Continue For
            End If
            ''如果非规则形体
            ''超出1个3个以上视为里面

            Dim box As BoundingBoxUV = curFace.GetBoundingBox
            ' The midpoint of the face's UV bounding box is used as the sample point for the
            ' normal and the ray origin.
            Dim midUV As UV = (box.Max + box.Min) / 2

            Dim normal As XYZ = curFace.ComputeNormal(midUV)
            Dim center As XYZ = curFace.Evaluate(midUV)

            Dim longCurve As Line = Nothing
            For Each edgeArray As EdgeArray In curFace.EdgeLoops
                For Each curEdge As Edge In edgeArray
                    If TypeOf curEdge.AsCurve Is Line Then

                        ' The longest straight edge supplies the in-plane ray direction; faces
                        ' without straight edges fall back to a cross product with Z, or with X
                        ' when that product is nearly zero.
                        If longCurve Is Nothing OrElse longCurve.Length < curEdge.AsCurve.Length Then
                            longCurve = CType(curEdge.AsCurve, Line)
                        End If
                    End If
                Next
            Next
            Dim crossDir As XYZ = Nothing
            If longCurve Is Nothing Then
                crossDir = normal.CrossProduct(XYZ.BasisZ)
                If crossDir.GetLength < PRECISION Then
                    crossDir = normal.CrossProduct(XYZ.BasisX)
                End If
            Else
                crossDir = longCurve.Direction.Normalize
            End If

            crossDir = crossDir.Normalize()
            ' crossDir2 is perpendicular to both the normal and crossDir, so the six rays cover
            ' three orthogonal axes in both directions.
            Dim crossDir2 = normal.CrossProduct(crossDir)

            Dim lines As New List(Of Line) From {Line.CreateBound(center, center + 1000.0 * crossDir),
                                                 Line.CreateBound(center, center + 1000.0 * crossDir2),
                                                 Line.CreateBound(center, center + 1000.0 * normal),
                                                 Line.CreateBound(center, center - 1000.0 * crossDir),
                                                 Line.CreateBound(center, center - 1000.0 * crossDir2),
                                                 Line.CreateBound(center, center - 1000.0 * normal)}
            Dim lineCount = 0
            For Each line In lines
                Try
                    ' Only the parts of each 1000 ft ray that lie inside the solid are returned.
                    Dim curve = solid.IntersectWithCurve(line, New SolidCurveIntersectionOptions() With {.ResultType = SolidCurveIntersectionMode.CurveSegmentsInside})
                    If curve IsNot Nothing Then
                        If curve.SegmentCount > 0 Then
                            For Each seg As Line In curve
                                ' A ray is counted once, at its first segment that leaves the face
                                ' or has an end point that cannot be projected onto it; so
                                ' lineCount ranges from 0 to 6.
                                If curFace.Intersect(seg) <> SetComparisonResult.Subset Then
                                    lineCount += 1
                                    Exit For
                                End If
                                Dim p0 = seg.GetEndPoint(0)
                                Dim p1 = seg.GetEndPoint(1)
                                If curFace.Project(p0) Is Nothing Then
                                    lineCount += 1
                                    Exit For
                                End If
                                If curFace.Project(p1) Is Nothing Then
                                    lineCount += 1
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                Catch ex As Exception

                End Try
            Next
            ' Example: if four of the six rays pass through material beyond the face, lineCount is
            ' 4 and the face's area goes to minArea. A ray whose intersection throws simply goes
            ' uncounted.
            If lineCount <= 3 Then
                ousideArea += curFace.Area
            Else
                minArea += curFace.Area
            End If
        Next
    End Sub

    ''' <summary>
    ''' GetItemAddValue returns flat collections of pairs, with a factor at each odd index and its
    ''' result key at the next. Each pair yields a copy of the base result with "*factor" appended
    ''' to the formula and the result multiplied by it; for example, the pair (1.05, K) applied to
    ''' 2.0 stores 2.1 under key K.
    ''' </summary>
    Protected Shadows Sub GetXsPly(ByVal countItem As String, ByRef calcResult As CalcResult, ByRef calcItemResult As CalcResult, ByRef colQDValue As Collection, ByRef colItemValue As Collection)
        Dim colXs As Collection = Nothing
        Dim colPly As Collection = Nothing


        GetItemAddValue(CurType, countItem, cptzhudianchang, colPly, colXs)

        If colPly.Count <> 0 Then
            For index = 1 To colPly.Count Step 2
                Dim calcResultTemp As CalcResult = calcResult.Copy
                calcResultTemp.formula += "*" + colPly(index).ToString
                calcResultTemp.result *= CDbl(colPly(index))
                colItemValue.Add(calcResultTemp, colPly(index + 1))
            Next
        End If

        If colXs.Count <> 0 Then
            For index = 1 To colXs.Count Step 2
                Dim calcResultTemp As CalcResult = calcItemResult.Copy
                calcResultTemp.formula += "*" + colXs(index).ToString
                calcResultTemp.result *= CDbl(colXs(index))
                colQDValue.Add(calcResultTemp.Copy, colXs(index + 1))
            Next
        End If
    End Sub

    ''' <summary>
    ''' An empty or Nothing collection is left unchanged. Otherwise the items are rebuilt with
    ''' cptChangDu and cptTiji first, followed by the other items in their original order, without
    ''' duplicates; for example, {A, cptChangDu} becomes {cptChangDu, cptTiji, A}.
    ''' </summary>
    Public Sub OrderCountItem(ByRef countItem As Collection)
        If Not countItem Is Nothing AndAlso countItem.Count <> 0 Then
            Dim newcountItem As Collection = New Collection

            newcountItem.Add(cptChangDu, cptChangDu)
            newcountItem.Add(cptTiji, cptTiji)
            For Each usercount As String In countItem
                If Not newcountItem.Contains(usercount) Then
                    newcountItem.Add(usercount, usercount)
                End If
            Next
            countItem = newcountItem
        End If
    End Sub

    ''' <summary>
    ''' The first solid serves as an accumulator and each later solid is united into it. A union of
    ''' 0.01 ft³ or less is dropped, and that solid's volume is lost. If a union throws, that
    ''' solid's volume is added separately. Feet are converted to millimetres, so 1 ft³ counts as
    ''' 28,316,846.592 mm³.
    ''' </summary>
    Public Shared Function GetUnionSolid(ByVal solids() As Solid) As Double
        If solids Is Nothing OrElse solids.Length = 0 Then
            Return 0.0
        End If

        Dim dTestVolumn As Solid = solids(0)
        Dim dMerge As Double = 0.0

        If solids IsNot Nothing AndAlso solids.Length > 0 Then
            Dim unionSolid As Solid
            For index = 1 To solids.Length - 1
                Dim curSolid As Solid = Nothing
                If TypeOf solids(index) Is Solid Then
                    curSolid = solids(index)
                End If
                If curSolid IsNot Nothing Then
                    Try
                        unionSolid = Intersect.GetUnionSolidNotTry(dTestVolumn, curSolid)
                        If unionSolid IsNot Nothing Then
                            If unionSolid.Volume > 0.01 Then
                                dTestVolumn = unionSolid
                            End If
                        End If
                    Catch ex As Exception
                        dMerge += curSolid.Volume * 304.8 * 304.8 * 304.8
                    End Try
                End If
            Next
        End If
        dMerge += dTestVolumn.Volume * 304.8 * 304.8 * 304.8
        Return dMerge
    End Function
End Class
