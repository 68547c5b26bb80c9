' Measures how the decoration surfaces of walls and bay windows are cut by crossing building
' elements. GetDECSubArea takes each wall solid in turn and splits the crossing columns, girders,
' boards, openings, walls, the category passed as colCrossTJX and stairs into overlapping and
' remaining solids. It projects the wall's side face into 2D and overlays those pieces to add
' their areas into one ByRef total per category. GetTJQOrQQDedStairArea repeats the stair step
' over a rectangle raised from the element's location curve. SubBayWindowsHole adds the bay-window
' cut-outs inside the decoration height band to an area total and a formula string.
Imports Autodesk.Revit.DB
Imports CptLib
Imports RevitLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

#Region "地面装修SalfArea算法"

#Region "按房间中的空间分层每层分别算"
    ''' <summary>
    ''' 计算地面往下每个层次的装修面积
    ''' </summary>
    Private Sub GetDECSubArea(wlist As Dictionary(Of CadLib.GraphicsBlock, Collection),
                           isDedGirderEnd As Boolean, isDedGirder As Boolean,
                        colCrossPole As Collection, colCrossGirder As Collection,
                         colCrossBoard As Collection, colCrossMCD As Collection,
                          colCrossQQ As Collection, colCrossTJX As Collection, colCrossStair As Collection,
                            ByRef poleArea As Double, ByRef girderArea As Double, ByRef boardArea As Double, ByRef mcdArea As Double, ByRef qqArea As Double, ByRef tjxArea As Double, ByRef stairArea As Double, ByRef col3DCheckId As Collection)
        ' Keys and Values are read by the same index i, so each pass pairs a graphic block with
        ' its own collection of wall elements.
        Dim keyList = wlist.Keys
        Dim valueList = wlist.Values
        For i = 0 To keyList.Count - 1
            ' An empty collection has no element to measure, so the entry is skipped before the
            ' 1-based Collection index (1) below is read.
            If valueList(i).Count = 0 Then
                Continue For
            End If
            Dim curWElem = CType(valueList(i)(1), Element)
            ' The fine-detail solids are merged into one solid. When that gives Nothing, the
            ' medium-detail solid is tried instead.
            Dim curSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curWElem, False, ViewDetailLevel.Fine))
            If curSolid Is Nothing Then
                curSolid = CalcGeometry3D.GetSolid(curWElem, ViewDetailLevel.Medium)
            End If
            If RevitDBOClass.GetProperValue(curWElem, curEle.Document, MTJClass.ASS_PROPERTYNAME_CW) = ASS_ANNOTATION Then
                ' An annotated wall is skipped here, as in the stair routine; entries after it in
                ' wlist are still measured.
                Continue For
            End If
            ' Only the first side face returned for the wall is measured; any other side faces are
            ' ignored here.
            Dim curFace = CalcGeometry3D.GetWallSideFaces1(curWElem)(0)

            Dim sol = curSolid
            ' Each category gets a pair of lists, one for the parts inside the wall solid and one
            ' for the parts outside it. ErrorSolids is shared by all seven calls and collects
            ' elements whose boolean operation failed.
            Dim ErrorSolids As New Collection
            Dim FirstMaterial As New List(Of SolidInfo)
            Dim firstDiffSolids As New List(Of SolidInfo)
            Dim SecondSolids As New List(Of SolidInfo)
            Dim secondDiffSolids As New List(Of SolidInfo)
            Dim ThirdSolids As New List(Of SolidInfo)
            Dim thirdDiffSolids As New List(Of SolidInfo)
            Dim ForthSolids As New List(Of SolidInfo)
            Dim forthDiffSolids As New List(Of SolidInfo)
            Dim FifthSolids As New List(Of SolidInfo)
            Dim fifthDiffSolids As New List(Of SolidInfo)
            Dim SixthSolids As New List(Of SolidInfo)
            Dim sixthDiffSolids As New List(Of SolidInfo)
            Dim SeventhSolids As New List(Of SolidInfo)
            Dim seventhDiffSolids As New List(Of SolidInfo)

            GetInterAndDiffSolid(sol, colCrossPole, FirstMaterial, firstDiffSolids, ErrorSolids)
            ' Girders go through their own routine, which also gets the current key's graphic so
            ' that girders parallel to it can be dropped.
            GetInterAndDiffSolidL(sol, colCrossGirder, wlist.Keys(i), isDedGirderEnd, isDedGirder, SecondSolids, secondDiffSolids, ErrorSolids)
            GetInterAndDiffSolid(sol, colCrossBoard, ThirdSolids, thirdDiffSolids, ErrorSolids)
            GetInterAndDiffSolidMCD(sol, colCrossMCD, ForthSolids, forthDiffSolids, ErrorSolids)
            GetInterAndDiffSolid(sol, colCrossQQ, FifthSolids, fifthDiffSolids, ErrorSolids)
            GetInterAndDiffSolid(sol, colCrossTJX, SixthSolids, sixthDiffSolids, ErrorSolids)
            GetInterAndDiffSolidStair(sol, colCrossStair, SeventhSolids, seventhDiffSolids, ErrorSolids)

            Dim ori As Autodesk.Revit.DB.Line = Nothing
            Dim secondaryOri As Autodesk.Revit.DB.Line = Nothing
            Dim orignPt As XYZ = Nothing
            Dim vtX As XYZ = Nothing
            Dim vtY As XYZ = Nothing
            Dim xOffset As Double = 0
            Dim yOffset As Double = 0
            ' Starts as the horizontal marker. GetRelativeCoordinate may overwrite it, and it is
            ' stored as the axis's elevation reference.
            Dim zOffset As String = RevitGeometryLib.XYZCalculate.HOR

            Dim axisThroughFace As New MTJClass.AxisInformation

            If TypeOf curFace Is PlanarFace Then
                Dim isHor = False
                ' The normal is sampled at the face's parametric midpoint. A Z component within
                ' PRECISION of +1 or -1 marks a face pointing straight up or down.
                If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse _
                    Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                    isHor = True
                End If

                ' GetRelativeCoordinate fills in the local axes, origin and direction vectors for
                ' the face. If it fails, the wall is skipped because there is no frame to project
                ' into. xOffset and yOffset are never changed, so both references stay 0.
                If CalcGeometry3D.GetRelativeCoordinate(curFace, ori, secondaryOri, orignPt, vtX, vtY, zOffset) Then
                    axisThroughFace.axisX = ori
                    axisThroughFace.axisY = secondaryOri
                    axisThroughFace.originPt = orignPt
                    axisThroughFace.vectorX = vtX
                    axisThroughFace.vectorY = vtY
                    axisThroughFace.yRef = yOffset
                    axisThroughFace.xRef = xOffset
                    axisThroughFace.xyzRef = zOffset '标高
                Else
                    Continue For
                End If

                Dim faceWithHoles() As GraphicsWithHole = Nothing
                If isHor Then
                    ' A horizontal face is flattened without the local axis. Any other planar face
                    ' is projected through axisThroughFace.
                    CalcTransform.TransformFaceToAreaGraphy(curFace, faceWithHoles)
                Else
                    CalcTransform.TransformFaceToAreaGraphy(curFace, axisThroughFace, faceWithHoles)
                End If
                If faceWithHoles Is Nothing Then
                    Continue For
                End If

                For Each planFaceWithHoles In faceWithHoles
                    Dim lstAreaObj As List(Of BasicOverObjClass1) = Nothing
                    ' The number argument becomes the piece's priority, which later decides the
                    ' total it is added to. Categories 1 and 4 to 7 pass both the outside and
                    ' inside lists, while girders (2) and boards (3) pass only the outside list.
                    GetAreaGraphyParam(planFaceWithHoles, curFace, isHor, firstDiffSolids, FirstMaterial, axisThroughFace, 1, lstAreaObj)
                    GetAreaGraphyParam(planFaceWithHoles, curFace, isHor, secondDiffSolids, axisThroughFace, 2, lstAreaObj)
                    GetAreaGraphyParam(planFaceWithHoles, curFace, isHor, thirdDiffSolids, axisThroughFace, 3, lstAreaObj)
                    GetAreaGraphyParam(planFaceWithHoles, curFace, isHor, forthDiffSolids, ForthSolids, axisThroughFace, 4, lstAreaObj)
                    GetAreaGraphyParam(planFaceWithHoles, curFace, isHor, fifthDiffSolids, FifthSolids, axisThroughFace, 5, lstAreaObj)
                    GetAreaGraphyParam(planFaceWithHoles, curFace, isHor, sixthDiffSolids, SixthSolids, axisThroughFace, 6, lstAreaObj)
                    GetAreaGraphyParam(planFaceWithHoles, curFace, isHor, seventhDiffSolids, SeventhSolids, axisThroughFace, 7, lstAreaObj)

                    If Not lstAreaObj Is Nothing AndAlso lstAreaObj.Count <> 0 Then
                        ' The face itself goes in as priority 0, the base shape the category
                        ' pieces are overlaid on.
                        Dim onecptOverObjClass = New BasicOverObjClass1()
                        onecptOverObjClass.priority = 0
                        onecptOverObjClass.obj = planFaceWithHoles
                        Dim lstFetchOverObj As List(Of BasicOverObjClass) = Nothing
                        GetModuleOverObj(onecptOverObjClass, lstAreaObj, lstFetchOverObj)

                        If Not lstFetchOverObj Is Nothing AndAlso lstFetchOverObj.Count <> 0 Then
                            For Each overObj In lstFetchOverObj
                                ' CalcArea is divided twice by 1000, so a piece of 2,500,000 adds
                                ' 2.5 to its total.
                                Dim area = overObj.obj.CalcArea / 1000 / 1000
                                Select Case overObj.priority
                                    Case 1 '柱
                                        poleArea += area
                                    Case 2 '梁
                                        girderArea += area
                                    Case 3 '压型板
                                        boardArea += area
                                    Case 4 '门窗
                                        mcdArea += area
                                    Case 5 '墙
                                        qqArea += area
                                    Case 6 '墙
                                        tjxArea += area
                                    Case 7 '楼梯
                                        stairArea += area
                                End Select
                                ' The Collection is keyed by the id string. Checking Contains
                                ' first keeps an element that appears in several pieces from
                                ' raising a duplicate-key error on Add.
                                If Not col3DCheckId.Contains(overObj.id.ToString) Then
                                    col3DCheckId.Add(overObj.id, overObj.id.ToString)
                                End If
                            Next
                        End If
                    End If
                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' 梁处理
    ''' </summary>
    Public Sub GetInterAndDiffSolidL(ByVal curSolid As Solid, ByVal colInterElem As Collection, ByVal lineGraphy As CadLib.GraphicsBlock, ByVal isDedGirderEnd As Boolean, ByVal isDedGirder As Boolean, ByRef dicInterSolid As List(Of SolidInfo), ByRef dicDiffSolid As List(Of SolidInfo) _
                                  , ByRef colErrorCpt As Collection, Optional ByRef isError As Boolean = False)
        ' A Nothing or empty collection leaves both output lists unchanged.
        If Not colInterElem Is Nothing AndAlso colInterElem.Count <> 0 Then
            For Each curelem As Element In colInterElem
                Dim loc = TryCast(curelem.Location, LocationCurve)
                If Not loc Is Nothing Then
                    Dim ggraphy = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, curelem)
                    ' A located girder parallel to the wall's graphic is skipped unless
                    ' isDedGirder is True. Girders without a LocationCurve are never dropped by
                    ' this check.
                    If GraphicsMathLib.LayerObjectClass.IsParallelObj(ggraphy, lineGraphy) AndAlso isDedGirder = False Then
                        '不能处理带坡度的情况，目前装修所有的都是水平的
                        Continue For
                    End If

                End If

                Dim solids = CalcGeometry3D.GetSolids(curelem, False, ViewDetailLevel.Fine)
                If solids Is Nothing OrElse solids.Length = 0 Then
                    Continue For
                End If
                Dim w2Solid = Intersect.GetUnionSolid(solids)
                Dim interSolid As Solid = Nothing
                ' If the intersection throws, the element is logged, isError is set and interSolid
                ' stays Nothing, so the whole girder solid ends up in the outside list.
                Try
                    interSolid = Intersect.GetIntersectSolidNotTry(curSolid, w2Solid)
                Catch ex As Exception
                    '求取实体交集出错
                    CalcLogClass.CptSubErrorlog(curelem, colErrorCpt)
                    isError = True
                End Try
                If Not interSolid Is Nothing Then
                    ' Each stored solid carries the element's integer id, so later area pieces can
                    ' be traced back to the element and recorded for checking.
                    dicInterSolid.Add(New SolidInfo(curelem.Id.IntegerValue, interSolid))
                Else
                    '没有交集，则用整个solid
                    dicDiffSolid.Add(New SolidInfo(curelem.Id.IntegerValue, w2Solid))
                    Continue For
                End If
                '将w2solid中减去交集部分添加到差集中
                Try

                    ' The outside part is the girder solid minus the whole wall solid.
                    Dim diffSolid = Intersect.GetDifferenceSolidNotTry(w2Solid, curSolid)
                    If Not diffSolid Is Nothing Then
                        dicDiffSolid.Add(New SolidInfo(curelem.Id.IntegerValue, diffSolid))
                    End If
                Catch ex As Exception
                    '计算出错
                    Try

                        '试图直接从整体中减去交集部分
                        Dim diffSolid = Intersect.GetDifferenceSolidNotTry(w2Solid, interSolid)
                        If Not diffSolid Is Nothing Then
                            dicDiffSolid.Add(New SolidInfo(curelem.Id.IntegerValue, diffSolid))
                        End If

                    Catch ex2 As Exception
                        ' Both subtractions failed, so the girder is logged and has no outside
                        ' part, though its overlapping part was already added.
                        CalcLogClass.CptSubErrorlog(curelem, colErrorCpt)
                        isError = True
                    End Try
                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the stair area cut from a band that runs along the current element's location curve.
    ''' The band goes from the curve up by height, and each wall in wlist supplies the projection
    ''' frame and its crossing stairs.
    ''' </summary>
    Private Function GetTJQOrQQDedStairArea(ByVal wlist As Dictionary(Of CadLib.GraphicsBlock, Collection), ByVal height As Double, ByVal colCrossStair As Collection)
        ' Returns 0 when the element has no location curve, there are no crossing stairs, or the
        ' band has no height.
        If TypeOf curEle.Location IsNot LocationCurve OrElse colCrossStair Is Nothing OrElse colCrossStair.Count = 0 OrElse height = 0.0 Then
            Return 0
        End If
        ' stairCol collects stair elements whose solid operations failed. It is only filled and is
        ' not returned.
        Dim stairCol = New Collection

        Dim keyList = wlist.Keys
        Dim valueList = wlist.Values
        Dim totalArea As Double = 0
        For i = 0 To keyList.Count - 1
            If valueList(i).Count = 0 Then
                Continue For
            End If
            Dim curWElem = CType(valueList(i)(1), Element)
            Dim curSolid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curWElem, False, ViewDetailLevel.Fine))
            If curSolid Is Nothing Then
                curSolid = CalcGeometry3D.GetSolid(curWElem, ViewDetailLevel.Medium)
            End If
            If RevitDBOClass.GetProperValue(curWElem, curEle.Document, MTJClass.ASS_PROPERTYNAME_CW) = ASS_ANNOTATION Then
                Continue For
            End If
            Dim curFace = CalcGeometry3D.GetWallSideFaces1(curWElem)(0)

            Dim sol = curSolid
            Dim SeventhSolids As New List(Of SolidInfo)
            Dim seventhDiffSolids As New List(Of SolidInfo)

            ' Only the stair category is split here, against the same wall solid that
            ' GetDECSubArea uses.
            GetInterAndDiffSolidStair(sol, colCrossStair, SeventhSolids, seventhDiffSolids, stairCol)

            Dim ori As Autodesk.Revit.DB.Line = Nothing
            Dim secondaryOri As Autodesk.Revit.DB.Line = Nothing
            Dim orignPt As XYZ = Nothing
            Dim vtX As XYZ = Nothing
            Dim vtY As XYZ = Nothing
            Dim xOffset As Double = 0
            Dim yOffset As Double = 0
            Dim zOffset As String = RevitGeometryLib.XYZCalculate.HOR

            Dim axisThroughFace As New MTJClass.AxisInformation

            If TypeOf curFace Is PlanarFace Then
                ' isHor is never set to True, so the area is always treated as lying on the wall's
                ' vertical face.
                Dim isHor = False
                If Not CalcGeometry3D.GetRelativeCoordinate(curFace, ori, secondaryOri, orignPt, vtX, vtY, zOffset) Then
                    ' Skips this wall and keeps the area already added by earlier walls.
                    Continue For
                End If
                Dim outOneDirection = CType(curEle.Location, LocationCurve).Curve
                ' height is divided by 304.8 to turn millimetres into Revit's internal feet. For
                ' example, 3048 gives a lift of 10 feet.
                Dim translation As Transform = Transform.CreateTranslation(New XYZ(0, 0, height / 304.8))
                Dim anotherCurve = outOneDirection.CreateTransformed(translation)
                Dim newOutOneDirection = outOneDirection
                Dim pt1 = newOutOneDirection.GetEndPoint(0)
                Dim pt2 = newOutOneDirection.GetEndPoint(1)
                ' Only the Z of the raised curve's start is kept, because both vertical edges end
                ' at that same level.
                Dim pt3 = anotherCurve.GetEndPoint(0).Z

                ' Vertical edges join each end of the base curve to the raised level. With the
                ' base and raised curves, they outline the band in the wall plane.
                Dim line1 As Curve = Autodesk.Revit.DB.Line.CreateBound(pt1, New XYZ(pt1.X, pt1.Y, pt3))
                Dim line2 As Curve = Autodesk.Revit.DB.Line.CreateBound(pt2, New XYZ(pt2.X, pt2.Y, pt3))

                Dim crvArr As New CurveArray
                crvArr.Append(newOutOneDirection)
                crvArr.Append(line1)
                crvArr.Append(anotherCurve)
                crvArr.Append(line2)

                axisThroughFace.axisX = ori
                axisThroughFace.axisY = secondaryOri
                axisThroughFace.originPt = orignPt
                axisThroughFace.vectorX = vtX
                axisThroughFace.vectorY = vtY
                axisThroughFace.yRef = yOffset
                axisThroughFace.xRef = xOffset
                axisThroughFace.xyzRef = zOffset '标高

                Dim areaGraphy As New GraphicsWithHole()
                ' The 3D outline is mapped into the face's local 2D frame. If the mapping fails,
                ' the wall adds nothing.
                areaGraphy.areaObj = CalcGeometry3D.Transform3DTo2DGraphy(crvArr, ori, secondaryOri, orignPt, vtX, vtY, zOffset)
                If areaGraphy.areaObj Is Nothing Then
                    Continue For
                End If

                Dim lstAreaObj As List(Of BasicOverObjClass1) = Nothing
                ' The stair pieces are passed with priority 1 because this routine keeps only one
                ' total.
                GetAreaGraphyParam(areaGraphy, curFace, isHor, seventhDiffSolids, SeventhSolids, axisThroughFace, 1, lstAreaObj)
                If lstAreaObj Is Nothing OrElse lstAreaObj.Count = 0 Then
                    Continue For
                End If

                Dim onecptOverObjClass = New BasicOverObjClass1()
                onecptOverObjClass.priority = 0
                onecptOverObjClass.obj = areaGraphy
                Dim lstFetchOverObj As List(Of BasicOverObjClass) = Nothing
                GetModuleOverObj(onecptOverObjClass, lstAreaObj, lstFetchOverObj)

                If lstFetchOverObj Is Nothing OrElse lstFetchOverObj.Count = 0 Then
                    Continue For
                End If
                For Each overObj In lstFetchOverObj
                    ' The raw CalcArea values are summed and returned without the division by
                    ' 1,000,000 used in GetDECSubArea.
                    totalArea += overObj.obj.CalcArea
                Next
            End If
        Next
        Return totalArea
    End Function
#End Region

#End Region

#Region "获取扣减面积"
    ''' <summary>
    ''' For each wall graphic in elem, the bay-window hole areas within the decoration band are
    ''' added to area, and a HOLE…JS term with that graphic's pieces is appended to formula.
    ''' </summary>
    Private Sub SubBayWindowsHole(elem As Dictionary(Of CadLib.GraphicsBlock, Collection), colCorssBayWindows As Collection, ByRef area As Double, ByRef formula As String)
        ' Without bay windows, area and formula are returned unchanged.
        If colCorssBayWindows Is Nothing OrElse colCorssBayWindows.Count = 0 Then Return
        Dim lstLen() As Double = Nothing
        Dim lstWidth() As Double = Nothing

        If Not elem Is Nothing AndAlso elem.Count > 0 Then
            Dim keyList = elem.Keys
            For i = 0 To keyList.Count - 1
                lstLen = Nothing
                lstWidth = Nothing
                For Each bayWinElem As Element In colCorssBayWindows
                    Dim len As Double = 0
                    Dim width As Double = 0
                    Dim bayWindowsElem = CType(bayWinElem, FamilyInstance)
                    Dim holeX As Double = 0
                    Dim holeY As Double = 0
                    Dim holeGraphy As CadLib.GraphicsBlock = Nothing
                    ' The helper returns the window's hole graphic and fills len and width, which
                    ' IsCross then tests against the band.
                    Dim bayWinGraphy = GetBayWindowsHoleGarphy(bayWindowsElem, len, width, holeX, holeY, holeGraphy)
                    If bayWinGraphy Is Nothing Then
                        Continue For
                    End If
                    Dim interH As Double = 0
                    ' The band runs from lineDecoDownHeight to lineDecoDownHeight plus nqmHeight.
                    ' When the window reaches into it, interH receives the height of the overlap.
                    Dim bl = IsCross(lineDecoDownHeight + nqmHeight, lineDecoDownHeight,
                                     len, width, interH)
                    If Not bl Then
                        Continue For
                    End If
                    Dim bayWinGraphys() As CadLib.GraphicsBlock = Nothing
                    ' The window graphic is overlaid on the current key's graphic, and only the
                    ' parts that coincide are returned as the pieces to deduct.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, keyList(i), bayWinGraphy, bayWinGraphys)
                    If bayWinGraphys Is Nothing Then
                        Continue For
                    End If
                    For Each tmpBayWindowsBLock In bayWinGraphys
                        Dim len1 = tmpBayWindowsBLock.CalcLen
                        ' Each piece deducts its length times the overlapping height. For example,
                        ' a piece 1500 long with interH of 600 adds 900,000.
                        area += len1 * interH

                        If lstLen Is Nothing Then
                            ' The arrays grow by one slot per piece. The first piece creates
                            ' arrays of length 1, and each later piece adds one more slot.
                            ReDim lstLen(0)
                            ReDim lstWidth(0)
                        Else
                            ReDim Preserve lstLen(lstLen.Length)
                            ReDim Preserve lstWidth(lstWidth.Length)
                        End If
                        ' lstLen and lstWidth are cleared for each key, so they carry only this
                        ' key's pieces.
                        lstLen(lstLen.Length - 1) = len1
                        lstWidth(lstWidth.Length - 1) = interH
                    Next

                Next
                ' ReturnFormula turns the paired lengths and heights into text, and its last
                ' character is removed before the text is wrapped.
                Dim strFormula As String = ReturnFormula(lstLen, lstWidth)
                If Not (strFormula Is Nothing OrElse strFormula.Length = 0) Then
                    strFormula = strFormula.Substring(0, strFormula.Length - 1)
                End If
                ' The HOLE and JS markers are appended for every key, even when strFormula is
                ' empty or Nothing.
                formula &= HOLE & strFormula & JS
            Next
        End If
    End Sub
#End Region
End Class
