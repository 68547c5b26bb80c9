' Collects, for one wall, the pieces of a level-line graphic that other elements cut or cover, and
' tags each piece with a height range, an element id and a priority. The method goes through its
' sources in a fixed order: the YZZ, YZL, YZB and YZQ element lists (priority 2), crossing girders
' (3), precomputed GirderInfo girders (4), crossing floors (5), level-ruler lines (6) and the flat
' pole/wall/girder parameter list (1). Each element first has to pass a height test against the
' wall's top and bottom. Its plan outline is then overlaid on lineGraphy, and each resulting piece
' becomes an OverObjClass in the returned collection. Floor-hole pieces and parameter-list entries
' are also written to the ByRef colFloorHoleLevelGraphy.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports System.Math
Imports CadLib
Imports CptLib
Imports GraphicsMathLib
Imports CADLib.CalcGeometry2D
Imports CADLib.GraphyMath
Imports CADLib.StringOperate
Imports CADLib.DrawLine
Imports CADLib.DimensionDraw

Imports CADLib.LineTextVerticalClass
Imports CADLib.InteractiveMath
Imports CADLib.WallMath
Imports CADLib.SearchLineKind

Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.GraphyTextClass
Imports GraphicsMathLib.GraphyRegionClass
Imports GraphicsMathLib.HoleClass


Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    '墙最高处的层高

    '墙的上翻高度
    '下翻高度

    ''' <summary>
    ''' 获取指定墙关联的楼层线条
    ''' </summary>
    ''' <param name="wall">指定墙</param>
    ''' <param name="colCrossGirder">横穿当前墙的所有的梁集合，横穿的判断使用扩展线相交判断。集合中的对象都是梁的Revit元素</param>
    ''' <param name="colCrossFloor">横穿当前墙的所有楼板集合,横穿的判断使用扩展线相交判断。集合中的对象都是板的Revit元素</param>
    ''' <returns>返回墙关联的楼层线条集合</returns>
    ''' <remarks>
    ''' Wall Floor Board直接从图元集合中获取，梁需要重新建立几何信息
    ''' 增加的梁下翻和梁宽度的代码
    ''' </remarks>
    Private Function GetLevelLineGraphy(ByVal wall As Element, ByVal isContainVerticalGirder As Boolean,
                                                 ByVal isSubAnGirder As Boolean,
                                                 ByVal xs As Double,
                                                 ByVal lineGraphy As GraphicsBlock, ByVal poleWallGirderLineParam As Collection,
                                                 ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal colCrossFloor As Collection, ByVal colYXParam As Collection,
                                                 ByRef colFloorHoleLevelGraphy As Collection,
                                                 ByVal colCrossYZQ As Collection,
                                                 ByVal colCrossYZB As Collection,
                                                 ByVal colCrossYZZ As Collection,
                                                 ByVal colCrossYZL As Collection) As Collection

        ' Accumulates OverObjClass entries from every source. The order of additions follows the
        ' order of the sections below, not the priority values.
        Dim colResult As Collection

        colResult = New Collection

        ' Returns an empty collection when every element source is Nothing or empty.
        ' poleWallGirderLineParam is not part of this test, so its entries are ignored in that
        ' case, and colFloorHoleLevelGraphy is left as the caller passed it.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                If colYXParam Is Nothing OrElse colYXParam.Count = 0 Then
                    If (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) AndAlso
                        (colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso
                        (colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso
                            (colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) AndAlso
                             (colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) Then
                        Return colResult
                    End If
                End If
            End If
        End If

        ' Created only after the guard. From here on the caller always gets a fresh collection,
        ' which the hole and parameter-list sections fill.
        colFloorHoleLevelGraphy = New Collection

        '主要流程：获取与当前墙相关联的梁、板、墙、楼层标尺对应的图形集合
        '1、梁图形集合的指向方式：梁先按照顺序搜索与墙相交的处理1个、2个和多个的，其他内容都不管，
        '然后对于相交的按照墙、楼板及楼层标尺进行细分
        '2、对于与梁相交的墙,做如下处理：
        '2.1 墙与梁相交的地方，梁横穿肯定是应指向到楼板处，但这个必须有楼板，否则，墙与梁相交但并不横穿，应指向梁否则这又成2.2类型了
        '2.2 墙与梁相交，但不横穿的（实际上又可以分为2种，一种是梁端头，一种是看到一部分的梁元素，但不相交），应该指向梁，如果没有当前墙（实际上两者是等于上相交的墙的情况的。）
        '2.3 墙与梁不相交，则要看楼板，如果墙与楼板相交，则认为与墙有关，其相交的梁认为与它有关
        '2.3.1 如果楼板处的梁与墙有关，则当前墙是梁的梁跨，墙与梁挂。墙指向梁可理解为与相交的墙处理方式一样。（这是上面查找梁时的原则，实际上，梁和墙相交的情况的墙的处理和墙与梁不相交但与楼板相交的方式)
        '2.3.2 如果楼板处的梁与墙无关，则当前墙与梁无关。墙既不指向梁，又不作梁跨（这只能理解为填板这一情况）

        '墙厚
        Dim wallValue As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, wall)


        ' Absolute top and bottom of the wall, filled ByRef. They are rounded with CInt each time
        ' they are passed to IsCross.
        Dim wallUpHeight = 0.0R, wallDownHeight = 0.0R
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)


        ' The midline is used for the parallel and IsAnGirder tests. The wall outline
        ' (wallLineObj) is used for the area-overlap tests against girder and floor outlines.
        Dim wallGraphy = GetWallMidlineObj(wall)
        Dim wallLineObj = GetWallGraphy(wall)

        ' One GriderClass instance is reused for girder extension and for reading floor holes in
        ' the floor section.
        Dim girder As GriderClass

        '所有的竖向柱处理
        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count > 0 Then
            ' Every YZZ element is skipped when it has no solid, fails the height test or has no
            ' lowest bottom face. Each surviving element contributes one priority-2 entry per
            ' overlay piece.
            For Each yzz As Element In colCrossYZZ
                Dim objYzzSolid = GetYZZSolid(yzz)
                If objYzzSolid IsNot Nothing Then
                    Dim yzzBox = objYzzSolid.GetBoundingBox
                    ' BoundingBoxXYZ Min/Max are in the box's own coordinates, so
                    ' Transform.Origin.Z is added to get the model Z. Multiplying by 304.8
                    ' converts Revit's internal feet to millimetres. For example, Max.Z 9.5 with
                    ' origin 0.5 gives CInt(3048) = 3048.
                    Dim upYzzHeight As Integer = CInt((yzzBox.Max.Z + yzzBox.Transform.Origin.Z) * 304.8)
                    Dim downYzzHeight As Integer = CInt((yzzBox.Min.Z + yzzBox.Transform.Origin.Z) * 304.8)
                    ' The wall's top and bottom and the element's top and bottom are passed to
                    ' IsCross with a last argument of 0. An element that IsCross rejects adds
                    ' nothing.
                    If IsCross(CInt(wallUpHeight), CInt(wallDownHeight), upYzzHeight, downYzzHeight, 0) Then
                        Dim objYzzSolidBottom = GetSolidLowBottomFace(objYzzSolid)
                        If objYzzSolidBottom IsNot Nothing Then
                            Dim objYzzSolidBottomList() As GraphicsBlock = Nothing
                            ' Overlays the bottom face on lineGraphy. The output array stays
                            ' Nothing when nothing is produced, which the next check relies on.
                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, objYzzSolidBottom, objYzzSolidBottomList)
                            If objYzzSolidBottomList IsNot Nothing Then
                                For Each intLine In objYzzSolidBottomList
                                    Dim obj2 = New OverObjClass
                                    obj2.obj = intLine
                                    obj2.upHeight = upYzzHeight
                                    obj2.downHeight = downYzzHeight
                                    ' The id is the Revit element id's integer value, so entries
                                    ' can be traced back to their source element.
                                    obj2.id = yzz.Id.IntegerValue
                                    obj2.priority = 2
                                    colResult.Add(obj2)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '所有的竖向梁处理
        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            ' Same flow as the YZZ section, applied to the YZL list and its solid.
            For Each YZL As Element In colCrossYZL
                Dim objYzlSolid = GetYZLSolid(YZL)
                If objYzlSolid IsNot Nothing Then
                    Dim yzlBox = objYzlSolid.GetBoundingBox
                    Dim upYzlHeight As Integer = CInt((yzlBox.Max.Z + yzlBox.Transform.Origin.Z) * 304.8)
                    Dim downYzlHeight As Integer = CInt((yzlBox.Min.Z + yzlBox.Transform.Origin.Z) * 304.8)
                    If IsCross(CInt(wallUpHeight), CInt(wallDownHeight), upYzlHeight, downYzlHeight, 0) Then
                        Dim objYzlSolidBottom = GetSolidLowBottomFace(objYzlSolid)
                        If objYzlSolidBottom IsNot Nothing Then
                            Dim objYzlSolidBottomList() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, objYzlSolidBottom, objYzlSolidBottomList)
                            If objYzlSolidBottomList IsNot Nothing Then
                                For Each intLine In objYzlSolidBottomList
                                    Dim obj2 = New OverObjClass
                                    obj2.obj = intLine
                                    obj2.upHeight = upYzlHeight
                                    obj2.downHeight = downYzlHeight
                                    obj2.id = YZL.Id.IntegerValue
                                    obj2.priority = 2
                                    colResult.Add(obj2)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '所有竖向板处理
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count > 0 Then
            ' Same flow as the YZZ section, applied to the YZB list and its solid.
            For Each YZB As Element In colCrossYZB
                Dim objYzbSolid = GetYZBSolid(YZB)
                If objYzbSolid IsNot Nothing Then
                    Dim yzbBox = objYzbSolid.GetBoundingBox
                    Dim upYzbHeight As Integer = CInt((yzbBox.Max.Z + yzbBox.Transform.Origin.Z) * 304.8)
                    Dim downYzbHeight As Integer = CInt((yzbBox.Min.Z + yzbBox.Transform.Origin.Z) * 304.8)
                    If IsCross(CInt(wallUpHeight), CInt(wallDownHeight), upYzbHeight, downYzbHeight, 0) Then
                        Dim objYzbSolidBottom = GetSolidLowBottomFace(objYzbSolid)
                        If objYzbSolidBottom IsNot Nothing Then
                            Dim objYzbSolidBottomList() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, objYzbSolidBottom, objYzbSolidBottomList)
                            If objYzbSolidBottomList IsNot Nothing Then
                                For Each intLine In objYzbSolidBottomList
                                    Dim obj2 = New OverObjClass
                                    obj2.obj = intLine
                                    obj2.upHeight = upYzbHeight
                                    obj2.downHeight = downYzbHeight
                                    obj2.id = YZB.Id.IntegerValue
                                    obj2.priority = 2
                                    colResult.Add(obj2)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '所有竖向墙处理
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
            ' Same flow as the YZZ section, applied to the YZQ list. The heights and id come from
            ' each YZQ element, not from the current wall.
            For Each YZQ As Element In colCrossYZQ
                Dim objWallSolid = GetYZQSolid(YZQ)
                If objWallSolid IsNot Nothing Then
                    Dim yzwallBox = objWallSolid.GetBoundingBox
                    Dim upWallHeight As Integer = CInt((yzwallBox.Max.Z + yzwallBox.Transform.Origin.Z) * 304.8)
                    Dim downWallHeight As Integer = CInt((yzwallBox.Min.Z + yzwallBox.Transform.Origin.Z) * 304.8)
                    If IsCross(CInt(wallUpHeight), CInt(wallDownHeight), upWallHeight, downWallHeight, 0) Then
                        Dim objWallSolidBottom = GetSolidLowBottomFace(objWallSolid)
                        If objWallSolidBottom IsNot Nothing Then
                            Dim objWallSolidBottomList() As GraphicsBlock = Nothing
                            OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, objWallSolidBottom, objWallSolidBottomList)
                            If objWallSolidBottomList IsNot Nothing Then
                                For Each intLine In objWallSolidBottomList
                                    Dim obj2 = New OverObjClass
                                    obj2.obj = intLine
                                    obj2.upHeight = upWallHeight
                                    obj2.downHeight = downWallHeight
                                    obj2.id = YZQ.Id.IntegerValue
                                    obj2.priority = 2
                                    colResult.Add(obj2)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '横穿当前墙的梁
        girder = New GriderClass

        ' Each girder goes through height, orientation, overlap and IsAnGirder filters. GoTo
        ' ExitSub2 acts as a continue to the next girder.
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girderObj As Element In colCrossGirder
                '梁高
                Dim leftUpHt As Integer = 0, leftDownHt As Integer = 0
                '获取梁的扩展图形
                Dim girderGraphy = GriderClass.GetGirderLine(girderObj)
                ' The girder line is extended with the whole crossing-girder collection as
                ' context, so neighbouring girders can affect how far it reaches. A Nothing result
                ' skips the girder.
                girderGraphy = girder.GetExtendGirderLocation(girderGraphy, girderObj, colCrossGirder)

                If girderGraphy IsNot Nothing Then
                    ' dX1 is only assigned in the non-unit-XS branch.
                    Dim dX1 As Double

                    '梁高

                    If (System.Math.Abs(GriderClass.GetGirderXS(girderGraphy, girderObj) - 1.0#) < 0.0001) Then

                        ' When GetGirderXS is 1 (within 0.0001), absolute heights come directly
                        ' from GetQFAbsoluteUDHeight. Note the argument order: bottom first, then
                        ' top.
                        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderObj, leftDownHt, leftUpHt)
                    Else

                        ' Otherwise the girder's bounding box in its owner view gives the Z range
                        ' in millimetres. Only its midpoint is used; the girder's own height value
                        ' is spread around that midpoint.
                        Dim girderBox = girderObj.get_BoundingBox(m_doc.GetElement(girderObj.OwnerViewId))
                        Dim girderUpHeight As Double = girderBox.Max.Z * 304.8
                        Dim girderDownHeight As Double = girderBox.Min.Z * 304.8
                        Dim girderMidHt As Double = (girderUpHeight + girderDownHeight) / 2
                        Dim midLevelValue As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girderObj, midLevelValue, 0, m_app)
                        ' Worked example: a box from 609.6 to 914.4 gives a midpoint of 762. A
                        ' height value of 500 then gives a top of CInt(1012) and a bottom of
                        ' CInt(512).
                        leftUpHt = CInt(girderMidHt + CDbl(midLevelValue / 2))
                        leftDownHt = CInt(girderMidHt - CDbl(midLevelValue / 2))
                        ' The girder band is then shifted so that its top matches the wall top.
                        ' With a wall top of 3000, dX1 = 1988, so the band becomes 3000/2512. The
                        ' girder height is kept and the band is aligned to the wall.
                        dX1 = wallUpHeight - leftUpHt
                        leftUpHt = CInt(leftUpHt + dX1)
                        leftDownHt = CInt(leftDownHt + dX1)
                    End If

                    ' A girder whose height band fails IsCross against the wall contributes
                    ' nothing.
                    If Not IsCross(CInt(wallUpHeight), CInt(wallDownHeight), leftUpHt, leftDownHt, 0) Then GoTo ExitSub2

                    '梁宽
                    Dim leftGirderValue As Integer = 0, leftGirderValue2 As Integer = 0
                    ' A girder given as a PolyLineBlock that is not parallel to the wall midline
                    ' is dropped, unless isContainVerticalGirder asks for such girders to be kept.
                    If (TypeOf girderGraphy Is PolyLineBlock) Then
                        If Not isContainVerticalGirder AndAlso Not GraphicsMathLib.LayerObjectClass.IsParallelObj(wallGraphy, girderGraphy) Then
                            GoTo ExitSub2
                        End If
                    End If

                    ' Reads two values in one call. leftGirderValue2 is not used afterwards.
                    ' leftGirderValue is halved to give the offset used to build the girder's area
                    ' outline.
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girderObj, leftGirderValue2, leftGirderValue, m_app)

                    ' For example, a value of 200 gives an offset of 100 on the girder line. A
                    ' Nothing area skips the girder.
                    Dim girderBlock = GetAreaObj(girderGraphy, CInt(leftGirderValue / 2))

                    If girderBlock Is Nothing Then GoTo ExitSub2
                    ' The wall outline must overlap the girder area, according to IsOverGraphy.
                    ' Otherwise the girder cannot cut this wall's line.
                    If (Not OverlayClass.IsOverGraphy(wallLineObj, girderBlock)) Then GoTo ExitSub2

                    ' Girders that IsAnGirder accepts against the wall midline, wall thickness and
                    ' girder value are excluded, unless isSubAnGirder is True.
                    If Not isSubAnGirder AndAlso IsAnGirder(wallGraphy, wallValue, girderGraphy, leftGirderValue) Then GoTo ExitSub2

                    Dim crossGraphys() As GraphicsBlock = Nothing
                    ' The overlay of the girder area on lineGraphy supplies the pieces. Each one
                    ' becomes a priority-3 entry carrying the girder's adjusted band and id.
                    OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, girderBlock, crossGraphys)
                    If crossGraphys Is Nothing Then GoTo ExitSub2

                    ' Both branches add identical entries, so the IsOverGraphy1 result does not
                    ' change the output here.
                    If OverlayClass.IsOverGraphy1(wallLineObj, girderBlock) Then
                        For Each cad In crossGraphys
                            Dim obj As New OverObjClass
                            obj.obj = cad
                            obj.upHeight = leftUpHt
                            obj.downHeight = leftDownHt
                            obj.id = girderObj.Id.IntegerValue
                            obj.priority = 3
                            colResult.Add(obj)
                        Next
                    Else
                        For Each cad In crossGraphys
                            Dim obj As New OverObjClass
                            obj.obj = cad
                            obj.upHeight = leftUpHt
                            obj.downHeight = leftDownHt
                            obj.id = girderObj.Id.IntegerValue
                            obj.priority = 3
                            colResult.Add(obj)
                        Next
                    End If
                End If
' Loop-continue target for all girder skips above.
ExitSub2:
            Next
        End If

        ' GirderInfo items carry precomputed heights, line, area and width, so no geometry is
        ' rebuilt here. Non-rectangular items are skipped at once.
        If colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            For Each rfqGirder In colCrossRFQGirder
                '应该是扩展线与扩展线修饰面相交，方可满足条件（暂时不考虑）
                If Not rfqGirder.IsRect Then Continue For

                ' Heights are taken as stored and rounded with CInt. There is no XS adjustment or
                ' shift to the wall top, unlike the girder section above.
                Dim leftUpHt As Integer = CInt(rfqGirder.upHeight)
                Dim leftDownHt As Integer = CInt(rfqGirder.downHeight)

                '获取梁的扩展图形
                '可能为空
                Dim girderLineObj = rfqGirder.lineObj
                ' A missing line leaves nothing to test for orientation or IsAnGirder, so the item
                ' is skipped.
                If girderLineObj Is Nothing Then Continue For
                If IsCross(CInt(wallUpHeight), CInt(wallDownHeight), leftUpHt, leftDownHt, 0) Then
                    If TypeOf girderLineObj Is PolyLineBlock Then
                        ' Same orientation rule as for the girder collection: a non-parallel
                        ' PolyLineBlock is dropped unless isContainVerticalGirder is set.
                        If Not isContainVerticalGirder AndAlso Not GraphicsMathLib.LayerObjectClass.IsParallelObj(wallGraphy, girderLineObj) Then
                            Continue For
                        End If
                    End If


                    ' Width feeds IsAnGirder. The height value is not used later in this method.
                    Dim leftGirderValue As Integer = CInt(rfqGirder.width)
                    Dim leftGirderValue2 As Integer = CInt(rfqGirder.height)

                    ' The prebuilt area outline stands in for the GetAreaObj result used in the
                    ' girder section.
                    Dim girderBlock = rfqGirder.areaObj
                    If girderBlock Is Nothing Then Continue For

                    If Not OverlayClass.IsOverGraphy(wallLineObj, girderBlock) Then Continue For

                    If Not isSubAnGirder AndAlso IsAnGirder(wallGraphy, wallValue, girderLineObj, leftGirderValue) Then Continue For

                    Dim crossGraphys() As GraphicsBlock = Nothing
                    OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, girderBlock, crossGraphys)
                    If crossGraphys Is Nothing Then Continue For

                    ' Pieces become priority-4 entries whose id is the GirderInfo id rather than a
                    ' Revit element id. Both branches add the same entries.
                    If OverlayClass.IsOverGraphy1(wallLineObj, girderBlock) Then
                        For Each cad In crossGraphys
                            Dim obj As New OverObjClass
                            obj.obj = cad
                            obj.upHeight = leftUpHt
                            obj.downHeight = leftDownHt
                            obj.id = rfqGirder.id
                            obj.priority = 4
                            colResult.Add(obj)
                        Next
                    Else
                        For Each cad In crossGraphys
                            Dim obj As New OverObjClass
                            obj.obj = cad
                            obj.upHeight = leftUpHt
                            obj.downHeight = leftDownHt
                            obj.id = rfqGirder.id
                            obj.priority = 4
                            colResult.Add(obj)
                        Next
                    End If
                End If

            Next
        End If


        '横穿当前墙的板对象处理
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            ' GoTo ExitSub3 acts as a continue for each floor. A floor is skipped on a mismatched
            ' XS, a failed height test, a missing bottom outline or an empty overlay.
            For Each floor As Element In colCrossFloor
                Dim boardXS As Double = 1.0#

                ' FamilyInstance floors keep XS = 1 without asking BoardClass. Other floors get
                ' their XS from GetBoardXS.
                If Not (TypeOf floor Is FamilyInstance) Then
                    boardXS = BoardClass.GetBoardXS(floor.Document, m_app, floor, False)
                End If

                ' When the xs argument differs from 1 but the board's XS equals 1 (both within
                ' 0.0001), the floor is ignored for this wall.
                If Abs(xs - 1.0#) > 0.0001 AndAlso System.Math.Abs(boardXS - 1.0#) < 0.0001 Then
                    GoTo ExitSub3
                End If
                Dim upBoardValue As Integer = 0, downBoardValue As Integer = 0
                ' A unit-XS board reads its absolute top and bottom directly. Otherwise the values
                ' come from the bounding box and the type thickness.
                If System.Math.Abs(boardXS - 1.0#) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, floor, upBoardValue, downBoardValue)
                Else
                    Dim thick = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, floor)
                    Dim floorBox = floor.get_BoundingBox(m_doc.GetElement(floor.OwnerViewId))
                    Dim upFloorHeight As Double = floorBox.Max.Z * 304.8
                    Dim downFloorHeight As Double = floorBox.Min.Z * 304.8
                    ' A zero thickness uses the raw box range. Otherwise the band is centred on
                    ' the box midpoint with the type thickness. For example, a box of 2800–3000
                    ' with thickness 120 gives a top of CInt(2960) and a bottom of CInt(2840).
                    If thick = 0 Then
                        upBoardValue = CInt(upFloorHeight)
                        downBoardValue = CInt(downFloorHeight)
                    Else
                        upBoardValue = CInt((upFloorHeight + downFloorHeight + thick) / 2)
                        downBoardValue = CInt((upFloorHeight + downFloorHeight - thick) / 2)
                    End If
                End If


                If Not IsCross(CInt(wallUpHeight), CInt(wallDownHeight), upBoardValue, downBoardValue, 0) Then GoTo ExitSub3


                ' The outline of the floor's bottom is the area that is overlaid on lineGraphy.
                Dim floorGraphy = GetBoardBottomAreaObj(floor)
                If floorGraphy Is Nothing Then GoTo ExitSub3


                Dim crossGraphys() As GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, floorGraphy, crossGraphys)
                If crossGraphys Is Nothing Then GoTo ExitSub3


                '1.1 这段认为，如果墙处于楼板交之外，仅有楼板面线，则选该楼板面线。在我们计算楼板面线与墙相交的算法中，其结果只用取了另外一条相交线
                '  补充1.1，就是我们在整墙布置时，布置楼板面线，该面线是与墙相交，还是与另外一面的墙相交。这个只要筛选出墙相交的面线上的对象就可一线。


                '1.2 如果墙处于楼板面内，则全部为楼板面线的延伸线
                If OverlayClass.IsOverGraphy1(wallLineObj, floorGraphy) Then
                    ' Each overlay piece becomes a priority-5 entry with the floor's band. Both
                    ' branches add the same entries.
                    For Each cad In crossGraphys
                        Dim obj As New OverObjClass
                        obj.obj = cad
                        obj.upHeight = upBoardValue
                        obj.downHeight = downBoardValue
                        obj.id = floor.Id.IntegerValue
                        obj.priority = 5
                        colResult.Add(obj)
                    Next
                Else
                    For Each cad In crossGraphys
                        Dim obj As New OverObjClass
                        obj.obj = cad
                        obj.upHeight = upBoardValue
                        obj.downHeight = downBoardValue
                        obj.id = floor.Id.IntegerValue
                        obj.priority = 5
                        colResult.Add(obj)
                    Next
                End If

                '板孔的问题，分板孔的情况：
                '1 墙面线在板孔面线下内部，墙面线直接分割为线条，不分割板孔
                '2 板孔面线在墙面线下面，但与墙面线不相交，则墙面线分割，板孔面线分割
                '3 板孔面线与墙面线相交，如果板孔底面标高与墙下翻高度及上翻高度之间，则板孔底面标高面线分割墙面线，不分割板孔。
                '4 板孔底面标高面线不与墙面线相交，则墙面线并不分割为板孔，同时板孔分割当前的墙面

                Dim colHoleObj = girder.GetHoleObj(m_doc, m_app, floor)

                '墙与板孔相交,则分割墙,如果不相交,不分割墙

                If colHoleObj Is Nothing OrElse colHoleObj.Count <= 0 Then GoTo ExitSub3

                ' For each hole outline the overlay is recomputed into crossGraphys. The hole is
                ' skipped when there are no pieces or when IsOverGraphy1(holeObj, lineGraphy) is
                ' False.
                For Each holeObj As GraphicsBlock In colHoleObj
                    '1 墙面线必须与板孔面相交
                    '2 墙面线不能被整包含在板孔面内
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(CadObj, lineGraphy, holeObj, crossGraphys)

                    If crossGraphys Is Nothing OrElse Not GraphicsMathLib.OverlayClass.IsOverGraphy1(holeObj, lineGraphy) Then Continue For

                    For Each cad As GraphicsBlock In crossGraphys
                        ' Pieces lying on the hole outline's path, according to
                        ' IsLineOnAreaGraphyPath, are left out. The others go only to
                        ' colFloorHoleLevelGraphy, with the floor's band and priority 5, not to
                        ' the main result.
                        If GraphyMath.IsLineOnAreaGraphyPath(cad, holeObj) Then
                            '不应将整条线指向到板孔面内
                        Else
                            Dim obj As New OverObjClass
                            obj.obj = cad
                            obj.upHeight = upBoardValue
                            obj.downHeight = downBoardValue
                            obj.id = floor.Id.IntegerValue
                            obj.priority = 5
                            colFloorHoleLevelGraphy.Add(obj)
                        End If
                    Next
                Next


' Loop-continue target for all floor skips, including floors without holes.
ExitSub3:
            Next
        End If


        '横穿当前墙的标尺对象处理
        If colYXParam IsNot Nothing AndAlso colYXParam.Count > 0 Then
            ' Each item is expected to be a LevelLineGraphy; CType throws on any other type.
            For Each ob In colYXParam
                Dim mesureObj As LevelLineGraphy
                mesureObj = CType(ob, LevelLineGraphy)
                ' Only the part of the ruler line shared with lineGraphy is kept. A ruler without
                ' such a part contributes nothing.
                Dim crossGraphy = LayerObjectClass.GetCrossPartObj(mesureObj.lineGraphy, lineGraphy)

                If crossGraphy IsNot Nothing Then
                    Dim obj As New OverObjClass
                    obj.obj = crossGraphy
                    ' The ruler's own heights are used as stored, with no IsCross test against the
                    ' wall band. Its entries get priority 6.
                    obj.upHeight = CInt(mesureObj.upheight)
                    obj.downHeight = CInt(mesureObj.downheight)
                    obj.id = mesureObj.elem.Id.IntegerValue
                    obj.priority = 6
                    colResult.Add(obj)
                End If
            Next
        End If

        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then


            ' The collection is read as flat 1-based groups of four items: graphic, top, bottom,
            ' id. Its Count must be a multiple of 4 so that t1 + 3 stays in range.
            For t1 = 1 To poleWallGirderLineParam.Count Step 4
                ' A DBNull or zero id marks a group to ignore.
                If IsDBNull(poleWallGirderLineParam.Item(t1 + 3)) OrElse
                    poleWallGirderLineParam.Item(t1 + 3) = 0 Then
                    Continue For
                End If

                If poleWallGirderLineParam.Item(t1) Is Nothing Then
                    Continue For
                End If

                ' The graphic must share a positive length with lineGraphy. Touching at a point or
                ' not meeting at all skips the group.
                If GraphicsMathLib.LayerObjectClass.GetCrossPartLen(lineGraphy, poleWallGirderLineParam.Item(t1)) <= 0 Then
                    Continue For
                End If

                Dim obj As New OverObjClass
                obj.obj = poleWallGirderLineParam.Item(t1)
                ' Heights and id are assigned as stored, without the IsCross test that the element
                ' sections use.
                obj.upHeight = poleWallGirderLineParam.Item(t1 + 1)
                obj.downHeight = poleWallGirderLineParam.Item(t1 + 2)
                obj.id = poleWallGirderLineParam.Item(t1 + 3)
                obj.priority = 1
                colResult.Add(obj)

                ' The same OverObjClass instance goes into both collections, so a change made
                ' through one collection is visible through the other.
                colFloorHoleLevelGraphy.Add(obj)

            Next
        End If

        ' The caller receives both this collection and the ByRef hole collection. The priority
        ' values identify which source produced each entry.
        Return colResult

    End Function

End Class
