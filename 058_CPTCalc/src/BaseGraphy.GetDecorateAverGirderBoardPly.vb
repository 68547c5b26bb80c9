' Measures how much the girders, floor slabs, constructional columns and other walls crossing one
' fixed-size board's cut line take up of that board's height band, and returns the result as a
' length-weighted height. GetDecorateAverGirderBoardPly first turns each crossing element into
' OverObjClass records, all gathered in colGirderObj. Each record holds a cut-line piece, its top
' and bottom height and its element id. The records are grouped by OrderAreaGraphysByElevation1
' and flattened into four-item runs for GetOrderObjParam, whose output is read back with the same
' four-item stride. Pieces of walls, windows and a fixed set of class names shorten the net board
' length, each other piece adds length times board thickness times height overlap, and the sum is
' divided by the net board volume. The ByRef arguments collect side results: a girder flag, the
' ids of elements measured by volume, and an added girder-height ratio.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


Imports GeometryObject = Autodesk.Revit.DB.GeometryObject
Imports CPTCalc.CommandData
Imports System.Windows
Imports CptLib
Imports GraphicsMathLib
Imports ElevationLib.MemoryProperDataClass
Imports System.Math
Partial Public Class BaseGraphy

    ''' <summary>
    ''' 计算装折梁定尺板范围内的梁板条
    ''' </summary>
    ''' <param name="wall"></param>
    ''' <param name="decorateWallOverLineGraphy"></param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="colCrossFloor"></param>
    ''' <param name="colCrossPole"></param>
    ''' <param name="lineDecoUH"></param>
    ''' <param name="lineDecoDH"></param>
    ''' <returns></returns>
    Protected Function GetDecorateAverGirderBoardPly(ByVal wall As Element, ByVal decorateWallOverLineGraphy As CadLib.GraphicsBlock, ByVal colCrossGirder As Collection,
                                                     ByVal isDedGirder As Boolean, ByVal isDedGirderEnd As Boolean, ByVal colCrossFloor As Collection,
                                                     ByVal colCrossPole As Collection, ByVal colCrossWall As Collection,
                                                     ByVal lineDecoUH As Double, ByVal lineDecoDH As Double,
                                                     ByRef col3DCheckId As Collection, ByRef IsHaveGirder As Boolean, ByRef crossGirderHeight As Double) As Double
        ' Only the girder and floor loops can put records into colGirderObj before the guard after
        ' them, so with neither a floor nor a girder the result is 0 here already; columns and
        ' walls alone never produce a result.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                Return 0
            End If
        End If

        ' Holds one OverObjClass per cut-line piece from every accepted girder, floor, column and
        ' wall; the grouping and the final ratio read only from this collection.
        Dim colGirderObj As New Collection
        '定尺板体
        Dim decorateWallUH As Integer = 0
        Dim decorateWallDH As Integer = 0
        ' CInt rounds the board band limits to the nearest integer (ties to even), so every height
        ' compare below works on whole numbers; e.g. 2999.6 becomes 3000.
        decorateWallUH = CInt(lineDecoUH)
        decorateWallDH = CInt(lineDecoDH)
        '剖切条件
        Dim curWallPly As Integer = 0
        Dim curWallMidGraphy As CadLib.GraphicsBlock = Nothing
        ' Line outline of curEle; each girder area later cuts it into the pieces in SolidBreaf.
        Dim curWallLineGraphy As CadLib.GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, curEle)
        Dim judge As New Judgement
        ' The board's class name, passed to judge.IsNQM in the girder and floor piece filters.
        Dim wallTypeCpt As String = GetComponentClassName(curEle, m_doc, LibString.cst_TypePro_WallOrFloorPly)
        '交高板判断的相交区域值
        Dim curWallGraphy As CadLib.GraphicsBlock = Nothing
        ' With a host wall, the wall's type thickness is used, its full outline is the board area
        ' and its midline is the reference for parallel tests; without one, curEle supplies
        ' thickness and area, and the cut line doubles as the midline.
        If wall IsNot Nothing Then '砖墙多构件
            curWallPly = CInt(GetWallPlyByType(m_doc, wall))
            If curWallPly = 0 Then
                ' A zero type thickness falls back to the Revit wall width, which is in feet;
                ' times 304.8 gives millimetres, e.g. 0.65617 ft gives 200.
                curWallPly = CInt(CType(wall, Wall).Width * 304.8)
            End If
            curWallGraphy = GetWallGraphy(wall) '原始墙体
            curWallMidGraphy = GetWallMidlineObj(wall)                              '墙体中线对象
        Else '非砖墙单构件
            curWallPly = CInt(GetWallPlyByType(m_doc, curEle))
            curWallMidGraphy = decorateWallOverLineGraphy
            ' curWallGraphy is filled through the last argument of this call.
            GetComponentAreaGraphy(m_doc, m_app, curEle, curWallGraphy)         '定尺板体的区域面对象构造体
        End If
        If decorateWallOverLineGraphy IsNot Nothing Then
            decorateWallOverLineGraphy.CalcLen()
        End If
        '上面定尺板体一个区域范围内的梁
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girder As Element In colCrossGirder
                Dim girderUH As Integer = 0
                Dim girderDH As Integer = 0
                Dim girderLine As CadLib.GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, girder)
                '得到梁的高度
                Dim GirderXS As Double = GriderClass.GetGirderXS(girderLine, girder)
                ' A factor within 0.0001 of 1 lets the girder's absolute top and bottom be read
                ' directly; GetQFAbsoluteUDHeight takes the bottom before the top.
                If Abs(GirderXS - 1) < 0.0001 Then
                    GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderDH, girderUH)
                Else
                    ' Otherwise the band is rebuilt from the bounding box: its middle Z, converted
                    ' from feet to millimetres, plus and minus half the depth that GetGriderHeight
                    ' returns in girderCenterOffset.
                    Dim objBoundingBox As BoundingBoxXYZ
                    objBoundingBox = girder.BoundingBox(m_doc.GetElement(girder.OwnerViewId))         '定尺板体容差盒子

                    Dim curWallObjHeight As Double = objBoundingBox.Max.Z * 304.8
                    Dim curWallObjDownHeight As Double = objBoundingBox.Min.Z * 304.8
                    Dim curWallObjMidHight As Double = (curWallObjHeight + curWallObjDownHeight) / 2

                    Dim girderCenterOffset As Integer = 0
                    GetGriderHeight(m_doc, girder, girderCenterOffset, 0, m_app)  '得到梁的宽度
                    girderUH = CInt(curWallObjMidHight + girderCenterOffset / 2)

                    girderDH = CInt(curWallObjMidHight - girderCenterOffset / 2)

                    ' The band is moved so its top equals the board top, keeping only its depth;
                    ' e.g. a box from 853.44 to 975.36 has middle 914.4, a depth of 400 gives 1114
                    ' and 714, and with decorateWallUH 3000 the offset 1886 yields 3000 and 2600.
                    Dim offset As Double = decorateWallUH - girderUH
                    girderUH = CInt(girderUH + offset) '只考虑分层标高的，由边界定位的则不管
                    girderDH = CInt(girderDH + offset)
                End If

                Dim lineGirderOverUH As Integer = decorateWallUH
                Dim lineGirderOverDH As Integer = decorateWallDH
                Dim girderCrossLength As Integer = 0
                ' IsCross compares the board band with the girder band and fills
                ' girderCrossLength; only a girder that passes this test can add pieces.
                If IsCross(lineGirderOverUH, lineGirderOverDH, girderUH, girderDH, girderCrossLength) Then
                    '相交才添加剖切面
                    '添加的时候，有可能梁盒子剖切高度与板体剖切高度完全相同，这样判断是否跟板体平行，
                    '平行则不添加  

                    If TypeOf girderLine Is CadLib.PolyLineBlock Then
                        '判断与板体是否平行
                        If LayerObjectClass.IsParallelObj(curWallMidGraphy, girderLine) = True Then
                            ' A polyline girder parallel to the board midline is kept only when
                            ' isDedGirder is set, and a non-parallel one only when isDedGirderEnd
                            ' is set; girder lines that are not PolyLineBlock skip this filter.
                            If isDedGirder = False Then
                                Continue For
                            End If
                        Else
                            If isDedGirderEnd = False Then
                                Continue For
                            End If
                        End If
                    End If
                    ' GetGriderHeight is called again, now reading its fourth argument; half of
                    ' that value is the offset GetAreaObj uses around the girder line to build the
                    ' girder area.
                    Dim girderUGirderH As Integer = 0
                    Dim girderDGirderH As Integer = 0
                    GetGriderHeight(m_doc, girder, girderDGirderH, girderUGirderH, m_app)                          '得到梁的宽度
                    Dim girderUHeight As Integer = CInt(girderUGirderH / 2)
                    Dim girderArea As CadLib.GraphicsBlock = GetAreaObj(girderLine, girderUHeight)            '梁体区域面对象
                    If Not IsNothing(girderArea) Then
                        '板体的轮廓横断面线集合
                        Dim SolidBreaf() As CadLib.GraphicsBlock = Nothing
                        ' SolidBreaf receives the pieces of the board's line outline that fall
                        ' inside the girder area; if it comes back Nothing the girder adds no
                        ' record.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curWallLineGraphy, girderArea, SolidBreaf)

                        '梁体区域面对象条件是板体的x轴存在断面线的同时又处于板体区域；Or 板体中线不存在梁体区域面对象
                        '如果这样的梁体如果与定尺板体位置上没有重叠区域的话就出现了底高柱的情况
                        If SolidBreaf IsNot Nothing Then
                            ' When the board area and girder area overlap, the outline pieces are
                            ' recorded instead of cut-line pieces; the cut line only has to touch
                            ' the girder area. Without overlap, each cut-line piece inside the
                            ' girder area is recorded.
                            If OverlayClass.IsOverGraphy1(curWallGraphy, girderArea) Then  '区域面对象交集

                                ' A piece is dropped only when it lies on the girder area's path
                                ' and judge.IsNQM accepts the board's class name; every other
                                ' piece goes on to the cut-line test.
                                For Each graphSolid In SolidBreaf
                                    '只有x直线梁体的板体断面线与x直线梁体的中线不可能既相交又存在交集，如果能得到，那么就是遇到了其他情况，
                                    '如：y直线L形相交梁体
                                    '2017/06/22 板条不用考虑斜折线的情况，即不能用板体的断面线而是板体的x轴线求交
                                    If Not OverlayClass.IsOnObjPath(girderArea, graphSolid) OrElse Not judge.IsNQM(wallTypeCpt) Then '不是异形墙
                                        Dim overWallLine() As CadLib.GraphicsBlock = Nothing
                                        ' Here the cut line is intersected only to confirm
                                        ' contact; the pieces in overWallLine are not stored in
                                        ' this branch.
                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, girderArea, overWallLine)
                                        If Not overWallLine Is Nothing Then
                                            Dim objLenAreaAverLineLs As Double = 0
                                            ' IsHaveGirder is set True only in the girder loop and
                                            ' is never reset, so the caller's incoming value
                                            ' stands when no girder piece is recorded.
                                            IsHaveGirder = True
                                            graphSolid.CalcLen()
                                            Dim overObjSolid As New OverObjClass
                                            overObjSolid.obj = graphSolid
                                            overObjSolid.upHeight = girderUH
                                            overObjSolid.downHeight = girderDH
                                            ' Each record keeps the element id so the later pass
                                            ' can look up its class name and count each wall-like
                                            ' element once.
                                            overObjSolid.id = girder.Id.IntegerValue
                                            colGirderObj.Add(overObjSolid)
                                        End If
                                    End If
                                Next
                            Else
                                '梁体区域面对象条件是板体
                                '处理梁相交的情况，求交跟梁有交集的板体轮廓线如果有轮廓线被遮挡则不显示，如果不被遮挡，则正常求交
                                '如果跟梁没有交集的轮廓线
                                Dim overWallLine() As CadLib.GraphicsBlock = Nothing
                                ' Each cut-line piece inside the girder area becomes its own
                                ' record with the girder's band.
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, girderArea, overWallLine)
                                If Not overWallLine Is Nothing Then
                                    Dim objLenAreaAverLineLs As Double = 0
                                    For Each overWallObj In overWallLine
                                        IsHaveGirder = True
                                        objLenAreaAverLineLs += overWallObj.CalcLen()
                                        Dim overObjSolid As New OverObjClass
                                        overObjSolid.obj = overWallObj
                                        overObjSolid.upHeight = girderUH
                                        overObjSolid.downHeight = girderDH
                                        overObjSolid.id = girder.Id.IntegerValue
                                        colGirderObj.Add(overObjSolid)
                                    Next
                                End If
                            End If

                        End If
                    End If
                End If
            Next
        End If
        '上面定尺板体一个区域范围内的板
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            ' Floors go through the same band logic as girders, with the floor type thickness
            ' taking the place of girder depth.
            For Each fl As Element In colCrossFloor
                Dim boardUH As Integer = 0
                Dim boardDH As Integer = 0

                Dim objBoundingBox As BoundingBoxXYZ
                objBoundingBox = fl.BoundingBox(m_doc.GetElement(fl.OwnerViewId))         '定尺板体容差盒子
                Dim curElePly As Double '板体的包络区域
                Dim boardXS As Double = 1
                ' Family-instance floors keep the factor 1 and so always use absolute heights;
                ' only other floors ask BoardClass.GetBoardXS.
                If Not TypeOf fl Is FamilyInstance Then '组合楼板

                    boardXS = BoardClass.GetBoardXS(fl.Document, m_app, fl, False)
                End If
                If Abs(boardXS - 1) < 0.0001 Then
                    ' GetBoardAbsoluteUDHeight takes the top before the bottom, the reverse of the
                    ' girder call.
                    GetBoardAbsoluteUDHeight(m_doc, fl, boardUH, boardDH)        '板体的上下标高值
                Else

                    Dim curWallObjHeight As Double = objBoundingBox.Max.Z * 304.8
                    Dim curWallObjDownHeight As Double = objBoundingBox.Min.Z * 304.8
                    Dim curWallObjMidHight As Double = (curWallObjHeight + curWallObjDownHeight) / 2

                    curElePly = GetBoardPlyByType(m_doc, fl)            '板体的厚度
                    ' Example: middle 3000 and thickness 120 give 3060 and 2940; with a board top
                    ' of 2950, the offset -110 moves them to 2950 and 2830.
                    boardUH = CInt(curWallObjMidHight + curElePly / 2)
                    boardDH = CInt(curWallObjMidHight - curElePly / 2)
                    Dim offset As Double = decorateWallUH - boardUH
                    boardUH = CInt(boardUH + offset) '只考虑分层标高的，由边界定位的则不管
                    boardDH = CInt(boardDH + offset)
                End If
                Dim lineFloorOverUH As Integer = 0
                lineFloorOverUH = decorateWallUH
                Dim lineFloorOverDH As Integer = 0
                lineFloorOverDH = decorateWallDH
                Dim floorCrossLength As Integer = 0
                ' As with girders, only a floor whose band passes IsCross against the board band
                ' is examined further.
                If IsCross(lineFloorOverUH, lineFloorOverDH, boardUH, boardDH, floorCrossLength) Then
                    '相交才添加剖切面
                    '查找板底面的区域面对象

                    Dim floorArea As CadLib.GraphicsBlock = GetBoardBottomAreaObj(fl)          '板体区域面对象
                    ' A floor counts only when its bottom area exists and IsOverGraphy reports
                    ' that it overlaps the board area; IsOverGraphy1 then chooses between filtered
                    ' and unfiltered pieces.
                    If floorArea IsNot Nothing AndAlso OverlayClass.IsOverGraphy(curWallGraphy, floorArea) Then
                        '板体的轮廓横断面线集合
                        Dim overFloorLine() As CadLib.GraphicsBlock = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, floorArea, overFloorLine)
                        If Not overFloorLine Is Nothing Then
                            Dim objLenAreaAverLineLs As Double = 0
                            If OverlayClass.IsOverGraphy1(curWallGraphy, floorArea) Then
                                For Each overFlObj In overFloorLine
                                    ' Same filter as for girders: a piece lying on the floor
                                    ' area's path is dropped only when judge.IsNQM accepts the
                                    ' board's class name.
                                    If Not OverlayClass.IsOnObjPath(floorArea, overFlObj) OrElse Not judge.IsNQM(wallTypeCpt) Then  '交集块改成断面线，同时不为异型墙
                                        objLenAreaAverLineLs += overFlObj.CalcLen()
                                        Dim overObjSolid As New OverObjClass
                                        overObjSolid.obj = overFlObj
                                        overObjSolid.upHeight = boardUH
                                        overObjSolid.downHeight = boardDH
                                        overObjSolid.id = fl.Id.IntegerValue
                                        colGirderObj.Add(overObjSolid)
                                    End If
                                Next
                            Else
                                ' Without overlap reported by IsOverGraphy1, every cut-line piece
                                ' is kept.
                                For Each overFlObj In overFloorLine
                                    objLenAreaAverLineLs += overFlObj.CalcLen()
                                    Dim overObjSolid As New OverObjClass
                                    overObjSolid.obj = overFlObj
                                    overObjSolid.upHeight = boardUH
                                    overObjSolid.downHeight = boardDH
                                    overObjSolid.id = fl.Id.IntegerValue
                                    colGirderObj.Add(overObjSolid)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Columns and walls only add to records already started by girders or floors; if neither
        ' gave a piece, the result is 0.
        If colGirderObj Is Nothing OrElse colGirderObj.Count = 0 Then
            Return 0
        End If

        '上面定尺板体一个区域范围内的构造柱
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            For Each Pole As Element In colCrossPole
                Dim PoleUH As Integer = 0
                Dim PoleDH As Integer = 0
                ' Column heights always come from GetPoleAbsoluteUDHeight; unlike girders and
                ' floors, there is no factor path.
                GetPoleAbsoluteUDHeight(m_doc, Pole, PoleUH, PoleDH)
                Dim lineFloorOverUH As Integer = 0
                lineFloorOverUH = decorateWallUH
                Dim lineFloorOverDH As Integer = 0
                lineFloorOverDH = decorateWallDH
                Dim poleCrossLength As Integer = 0

                ' After IsCross, a column is kept only if its top is at or above the board top or
                ' its overlap covers the full band; e.g. against a 2600 to 3000 band, a column
                ' topping out at 2800 passes only if its reported overlap reaches 400.
                If IsCross(lineFloorOverUH, lineFloorOverDH, PoleUH, PoleDH, poleCrossLength) Then
                    '相交才添加剖切面
                    If PoleUH >= lineFloorOverUH OrElse poleCrossLength >= lineFloorOverUH - lineFloorOverDH Then

                        Dim PoleArea As CadLib.GraphicsBlock = Nothing
                        ' The column area must be built, have positive area and overlap the board
                        ' area by IsOverGraphy1 before its cut-line pieces are taken.
                        If GetComponentAreaGraphy(m_doc, m_app, Pole, PoleArea) = True AndAlso PoleArea IsNot Nothing AndAlso PoleArea.CalcArea > 0 AndAlso OverlayClass.IsOverGraphy1(curWallGraphy, PoleArea) Then
                            '构造柱区域面对象
                            Dim poleOverLine() As CadLib.GraphicsBlock = Nothing

                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, PoleArea, poleOverLine)
                            If Not poleOverLine Is Nothing Then
                                For Each poleLineObj In poleOverLine
                                    Dim overObjSolid As New OverObjClass
                                    overObjSolid.obj = poleLineObj
                                    overObjSolid.upHeight = PoleUH
                                    overObjSolid.downHeight = PoleDH
                                    overObjSolid.id = Pole.Id.IntegerValue
                                    colGirderObj.Add(overObjSolid)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        Dim wallfloorName As String = ""
        If wall IsNot Nothing Then
            ' The host wall's class name, compared with each other wall's class name as an
            ' alternative to the IsTWall and IsQWall pairings.
            wallfloorName = GetComponentClassName(wall, m_doc, LibString.cst_TypePro_WallOrFloorPly)
        End If

        Dim wallPoint As New CadLib.PointDouble
        Dim wallFPoint As New CadLib.PointDouble
        ' The two ends of the board cut line are the reference points for deciding how another
        ' wall meets the board.
        decorateWallOverLineGraphy.GetBegEndPoint(wallPoint, wallFPoint)
        '上面板体一个区域范围内的砖墙
        If colCrossWall IsNot Nothing AndAlso colCrossWall.Count > 0 Then
            For Each wall1 As Element In colCrossWall
                ' The host wall itself is skipped by id, and only elements that judge.IsWall
                ' accepts and that are Revit Wall instances are tested.
                If (wall Is Nothing OrElse wall1.Id.IntegerValue <> wall.Id.IntegerValue) AndAlso judge.IsWall(m_doc, wall1) Then
                    Dim wall1UH As Integer = 0
                    Dim wall1DH As Integer = 0
                    If TypeOf wall1 Is Wall Then
                        GetWallAbsoluteUDHeight(m_doc, wall1, wall1UH, wall1DH)
                        Dim crossLengthFloor As Double = 0           '相交的长度限定，不能小于最后数值
                        Dim lineFloorOverUH As Integer = 0
                        lineFloorOverUH = decorateWallUH
                        Dim lineFloorOverDH As Integer = 0
                        lineFloorOverDH = decorateWallDH
                        ' Mirror of the column rule: a wall whose top is below the board top and
                        ' whose overlap is shorter than the band is skipped.
                        If IsCross(lineFloorOverUH, lineFloorOverDH, wall1UH, wall1DH, crossLengthFloor) Then
                            '相交才添加剖切面
                            If wall1UH < lineFloorOverUH AndAlso crossLengthFloor < lineFloorOverUH - lineFloorOverDH Then
                                Continue For
                            End If

                            Dim midLine As CadLib.GraphicsBlock
                            midLine = GetWallMidlineObj(wall1)
                            Dim pt1 As New CadLib.PointDouble
                            Dim pt2 As New CadLib.PointDouble
                            midLine.GetBegEndPoint(pt1, pt2)

                            Dim wall1TypeCptName As String = GetComponentClassName(wall1, m_doc, LibString.cst_TypePro_WallOrFloorPly)

                            Dim wallArea As CadLib.GraphicsBlock
                            ' If either end of wall1's midline coincides with either end of the
                            ' cut line, nothing is added for wall1; otherwise the next test asks
                            ' whether a cut-line end lies inside wall1's area.
                            wallArea = GetWallGraphy(wall1)
                            '交高板体最小点与砖墙中线对象最大点不重合，同时交高板体最大点与砖墙中线对象最小点不重合
                            If GraphicsMathLib.ComponentMath.IsSamePoint(pt1, wallPoint) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(pt2, wallPoint) _
                            OrElse GraphicsMathLib.ComponentMath.IsSamePoint(pt1, wallFPoint) OrElse GraphicsMathLib.ComponentMath.IsSamePoint(pt2, wallFPoint) Then
                            Else
                                '跟定尺板体区域面对象有点一样
                                If LayerObjectClass.IsVisible(wallArea, wallPoint) OrElse LayerObjectClass.IsVisible(wallArea, wallFPoint) Then
                                    '不能少了，中线条件防止的是砖墙要多构件的厚度比板体多的情况
                                    If (IsTWall(curEle) AndAlso IsTWall(wall1)) OrElse (IsQWall(curEle) AndAlso IsQWall(wall1)) OrElse (IsQWall(curEle) AndAlso IsTWall(wall1)) OrElse wallfloorName = wall1TypeCptName Then
                                        ' With a cut-line end inside wall1, only matching pairs
                                        ' count: both IsTWall, both IsQWall, an IsQWall board with
                                        ' an IsTWall wall1, or equal class names. A non-parallel
                                        ' wall1 always adds its pieces, and a parallel one goes
                                        ' through the tie-break below.
                                        If LayerObjectClass.IsParallelObj(curWallMidGraphy, midLine) = False Then

                                            Dim overWallLine() As CadLib.GraphicsBlock = Nothing
                                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, wallArea, overWallLine)
                                            If Not overWallLine Is Nothing Then
                                                For Each overWallObj In overWallLine
                                                    Dim overObjSolid As New OverObjClass
                                                    overObjSolid.obj = overWallObj
                                                    overObjSolid.upHeight = wall1UH
                                                    overObjSolid.downHeight = wall1DH
                                                    overObjSolid.id = wall1.Id.IntegerValue
                                                    colGirderObj.Add(overObjSolid)
                                                Next
                                            End If
                                        Else
                                            ' For parallel walls of the same type, the thicker one
                                            ' claims the shared part, and at equal thickness the
                                            ' lower element id wins, so of two equal walls only
                                            ' one counts it.
                                            If judge.IsSameTypeWall(m_doc, wall1, curEle) Then
                                                If GetWallPlyByType(m_doc, wall1) > GetWallPlyByType(m_doc, curEle) Then
                                                    Dim overWallLine() As CadLib.GraphicsBlock = Nothing
                                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, wallArea, overWallLine)
                                                    If Not overWallLine Is Nothing Then
                                                        For Each overWallObj In overWallLine
                                                            Dim overObjSolid As New OverObjClass
                                                            overObjSolid.obj = overWallObj
                                                            overObjSolid.upHeight = wall1UH
                                                            overObjSolid.downHeight = wall1DH
                                                            overObjSolid.id = wall1.Id.IntegerValue
                                                            colGirderObj.Add(overObjSolid)
                                                        Next
                                                    End If
                                                Else
                                                    ' E.g. for two 200-thick parallel walls with ids 101
                                                    ' and 205, wall 101 is added when curEle is 205, but
                                                    ' wall 205 is not added when curEle is 101.
                                                    If GetWallPlyByType(m_doc, wall1) = GetWallPlyByType(m_doc, curEle) AndAlso wall1.Id < curEle.Id Then
                                                        Dim overWallLine() As CadLib.GraphicsBlock = Nothing
                                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, wallArea, overWallLine)
                                                        If Not overWallLine Is Nothing Then
                                                            For Each overWallObj In overWallLine
                                                                Dim overObjSolid As New OverObjClass
                                                                overObjSolid.obj = overWallObj
                                                                overObjSolid.upHeight = wall1UH
                                                                overObjSolid.downHeight = wall1DH
                                                                overObjSolid.id = wall1.Id.IntegerValue
                                                                colGirderObj.Add(overObjSolid)
                                                            Next
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' A parallel wall1 of a different type always adds
                                                ' its pieces.
                                                Dim overWallLine() As CadLib.GraphicsBlock = Nothing
                                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, wallArea, overWallLine)
                                                If Not overWallLine Is Nothing Then
                                                    For Each overWallObj In overWallLine
                                                        Dim overObjSolid As New OverObjClass
                                                        overObjSolid.obj = overWallObj
                                                        overObjSolid.upHeight = wall1UH
                                                        overObjSolid.downHeight = wall1DH
                                                        overObjSolid.id = wall1.Id.IntegerValue
                                                        colGirderObj.Add(overObjSolid)
                                                    Next
                                                End If
                                            End If

                                        End If

                                    End If
                                Else
                                    ' With no cut-line end inside wall1, a wall1 with a midline
                                    ' end inside the board area adds nothing. Otherwise matching
                                    ' pairs (here without the IsQWall board with IsTWall wall1
                                    ' case) add only when IsBigger(curEle, wall1, biggerFlag)
                                    ' returns True, and non-matching pairs always add.
                                    If LayerObjectClass.IsVisible(curWallGraphy, pt1) OrElse LayerObjectClass.IsVisible(curWallGraphy, pt2) Then

                                    Else
                                        '跟定尺板体区域面对象没有点一样

                                        If (IsTWall(curEle) AndAlso IsTWall(wall1)) OrElse (IsQWall(curEle) AndAlso IsQWall(wall1)) OrElse wallfloorName = wall1TypeCptName Then
                                            Dim biggerFlag As Boolean = False
                                            If IsBigger(curEle, wall1, biggerFlag) Then
                                                Dim overWallLine() As CadLib.GraphicsBlock = Nothing
                                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, wallArea, overWallLine)
                                                If Not overWallLine Is Nothing Then
                                                    For Each overWallObj In overWallLine
                                                        Dim overObjSolid As New OverObjClass
                                                        overObjSolid.obj = overWallObj
                                                        overObjSolid.upHeight = wall1UH
                                                        overObjSolid.downHeight = wall1DH
                                                        overObjSolid.id = wall1.Id.IntegerValue
                                                        colGirderObj.Add(overObjSolid)
                                                    Next
                                                End If
                                            End If
                                        Else
                                            Dim overWallLine() As CadLib.GraphicsBlock = Nothing
                                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateWallOverLineGraphy, wallArea, overWallLine)
                                            If Not overWallLine Is Nothing Then
                                                For Each overWallObj In overWallLine
                                                    Dim overObjSolid As New OverObjClass
                                                    overObjSolid.obj = overWallObj
                                                    overObjSolid.upHeight = wall1UH
                                                    overObjSolid.downHeight = wall1DH
                                                    overObjSolid.id = wall1.Id.IntegerValue
                                                    colGirderObj.Add(overObjSolid)
                                                Next
                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '计算碰头长度
        Dim crossTo As Double = 0
        ' crossTo sums piece lengths to take off the board length, while crossFloor and crossLs
        ' sum length times board thickness times height overlap.
        Dim crossFloor As Double = 0
        Dim crossLs As Double = 0
        ' Only crossTo is guarded by bcid; volume pieces are summed once per piece, whatever their
        ' id.
        Dim bcid As New List(Of Integer) '存储已经计算过的ID，在多块区域重合的地方不能再次扣减碰头范围
        Dim OrderGirderCollection As Collection
        ' OrderAreaGraphysByElevation1 returns groups, each a Collection of OverObjClass, and each
        ' group is flattened into runs of four items: piece, top, bottom, id.
        OrderGirderCollection = OrderAreaGraphysByElevation1(colGirderObj)
        If OrderGirderCollection IsNot Nothing Then
            For Each par As Collection In OrderGirderCollection
                Dim colParamObj As New Collection
                For Each solid As OverObjClass In par '得到排序集合
                    colParamObj.Add(solid.obj)
                    colParamObj.Add(solid.upHeight)
                    colParamObj.Add(solid.downHeight)
                    colParamObj.Add(solid.id)
                Next
                Dim reParam As Collection = Nothing
                ' reParam comes back in the same four-item layout, read with the 1-based index i:
                ' i is the piece, i+1 the top, i+2 the bottom and i+3 the id. E.g. two pieces give
                ' 8 items, so i takes 1 and 5.
                GetOrderObjParam(decorateWallOverLineGraphy, colParamObj, reParam)
                If reParam Is Nothing OrElse reParam.Count = 0 Then
                    Continue For
                End If
                If reParam IsNot Nothing AndAlso reParam.Count > 0 Then
                    For i As Integer = 1 To reParam.Count Step 4
                        '剖切条件
                        If reParam.Item(i + 3) <> 0 Then
                            ' Items with id 0 are ignored; for the rest, the element's class name
                            ' decides which sum the piece goes into.
                            Dim overType As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(reParam(i + 3)))), m_doc, LibString.cst_TypePro_WallOrFloorPly)
                            ' For a class name in this fixed set or a window, the piece length
                            ' goes into crossTo and is subtracted from the board length, once per
                            ' element id.
                            If overType = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6850) OrElse overType = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3334) OrElse overType = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6860) OrElse overType = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6868) OrElse overType = LibString.cst_TypePro_Window Then
                                If Not bcid.Contains(CInt(reParam.Item(i + 3))) Then
                                    crossTo += CType(reParam.Item(i), CadLib.GraphicsBlock).CalcLen()   '重叠部分，跟墙一样
                                    bcid.Add(CInt(reParam.Item(i + 3))) '如果已经计算过碰头长度，那么重叠的构件就不再计算
                                End If
                            Else
                                ' Any other element that judge.IsWall accepts is treated the same
                                ' way.
                                Dim isWall0 As Boolean = judge.IsWall(m_doc, m_doc.GetElement(New ElementId(CInt(reParam.Item(i + 3)))))
                                If isWall0 = True Then
                                    If Not bcid.Contains(CInt(reParam.Item(i + 3))) Then
                                        crossTo += CType(reParam.Item(i), CadLib.GraphicsBlock).CalcLen()
                                        bcid.Add(CInt(reParam.Item(i + 3))) '如果已经计算过碰头长度，那么重叠的构件就不再计算
                                    End If
                                Else
                                    '因为组合墙不是二维对象，而是3维对象，所以是计算不出来的
                                    Dim crossLengthGirder As Integer = 0
                                    ' Every other element counts by volume only if its band meets
                                    ' the board band, with crossLengthGirder as the height factor;
                                    ' e.g. a piece 1000 long, thickness 200 and overlap 300 add
                                    ' 60,000,000.
                                    If IsCross(decorateWallUH, decorateWallDH, CInt(reParam.Item(i + 1)), CInt(reParam.Item(i + 2)), crossLengthGirder) Then
                                        ' Elements with this one class name are left out of
                                        ' crossLs and col3DCheckId but are still counted in
                                        ' crossFloor.
                                        If overType = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(3796) Then '组合墙不是二维对象，而是3维对象
                                        Else
                                            crossLs += CType(reParam.Item(i), CadLib.GraphicsBlock).CalcLen * curWallPly * crossLengthGirder
                                            If Not col3DCheckId.Contains(reParam.Item(i + 3).ToString) Then
                                                ' col3DCheckId is keyed by the id's text, so the
                                                ' Contains check keeps one entry per element.
                                                col3DCheckId.Add(reParam.Item(i + 3), reParam.Item(i + 3).ToString)
                                            End If
                                        End If
                                        crossFloor += CType(reParam.Item(i), CadLib.GraphicsBlock).CalcLen * curWallPly * crossLengthGirder
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If

        '定尺板体长度
        Dim wallLs As Double = curWallPly * (decorateWallOverLineGraphy.CalcLen() - crossTo)
        ' wallLs is thickness times the net cut-line length after crossTo. E.g. 3000 minus 500 at
        ' thickness 200 gives 500,000, and crossFloor 60,000,000 then returns 120, the overlap
        ' height spread over the net length. A wallLs of zero or less returns 0 and leaves
        ' crossGirderHeight as it was.
        If wallLs > 0 Then
            ' The caller's crossGirderHeight is increased, not replaced.
            crossGirderHeight += (crossLs / wallLs)
            Return crossFloor / wallLs
        End If
        Return 0
    End Function

End Class
