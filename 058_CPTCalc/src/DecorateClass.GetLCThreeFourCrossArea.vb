' Measures where one girder's edge line crosses neighbouring or spanning girders and books each
' crossing as either a length or a cross-section area. GetLCThreeFourCrossArea makes two passes
' over colCrossGirder. The first pass intersects griderCal where it was given. The second
' intersects griderCal after it is moved by width, and only takes girders of four listed class
' names that the first pass did not put in tmpCol. Each accepted crossing either adds its length
' to relater, bigger, subGirder or subRelater and writes a five-item record to colLen, or, when
' the girders share only part of their depth, adds an area to CrossArea and writes a five-item
' record to colArea. Option Strict Off lets the untyped Collection items in resultCol pass into
' Double and point arguments without casts.
Option Strict Off
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit
Imports System.Math
Imports ElevationLib
Imports CPTCalc.CostOptimizeClass
Imports CPTCalc.AutoCadClass

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    ''' <summary>
    ''' 斜交三、四面锓边，计算斜交面长度及面积
    ''' </summary>
    ''' <param name="colCrossGirder">与之相交的相邻或跨边梁的集合</param>
    ''' <param name="griderCal">梁面被交对象</param>
    ''' <param name="girderElem">梁对象</param>
    ''' <param name="width">斜交宽度</param>
    ''' <param name="height">斜交高度</param>
    ''' <param name="boardPly">板厚</param>
    ''' <param name="Length">计算最后得到的长度</param>
    ''' <param name="bigger">计算出来大于当前梁的长度</param>
    ''' <param name="relater">计算跨梁长度的合计</param>
    ''' <param name="CrossArea">交叉截面的总面积</param>
    ''' <param name="Poleobjs">柱子对象，用于判断与短梁的相交面积一定要与柱子相交,当长梁穿过距离小于LONG_CROSS,那么梁的净跨就用长梁面与短梁的交点与短梁的锓边垂直相交的点来计算</param>
    ''' <param name="subGirder">梁与梁锓边不相等的长度</param>
    Private Sub GetLCThreeFourCrossArea(ByVal colCrossGirder As Collection, ByVal griderCal As CadLib.GraphicsBlock, ByVal girderElem As Element, ByVal width As Integer, ByVal height As Integer, ByVal boardPly As Integer, ByRef Length As Integer, ByRef bigger As Integer, _
                                                               ByRef relater As Integer, ByRef CrossArea As Double, ByVal Poleobjs() As CadLib.GraphicsBlock, ByRef colLen As Collection, ByRef colArea As Collection, _
                                                                       Optional ByRef subGirder As Integer = 0, Optional ByRef subRelater As Integer = 0)
        ' tmpCol holds the integer element ids of cross girders whose partial-depth area was
        ' booked with the cross-span label in the first pass; the second pass skips these ids so
        ' that area is not booked again.
        Dim tmpCol As Collection
        Dim crossBlock As CadLib.GraphicsBlock
        ' resultCol receives from LineArea the two intersection points as four 1-based items x1,
        ' y1, x2, y2; it is cleared before each cross girder so points from one crossing cannot
        ' carry into the next.
        Dim resultCol As Collection
        Dim girderSp As CadLib.PointDouble, girderEp As CadLib.PointDouble
        Dim girderArea As CadLib.GraphicsBlock
        Dim girderHigh As Integer, girderBottomHeight As Integer
        Dim crossSp As CadLib.PointDouble, crossEp As CadLib.PointDouble, j As Integer
        Dim len_ As Integer, len1 As Integer
        Dim sp As CadLib.PointDouble, ep As CadLib.PointDouble
        Dim plano As CadLib.GraphicsBlock
        Dim stLine As CadLib.GraphicsBlock
        Dim stSp As CadLib.PointDouble, [stEp] As CadLib.PointDouble
        Dim highbottom As Double, lowbottom As Double
        Dim mX As Integer
        Dim girderxs As Double, crosspoleName As String = ""
        Dim leng As Integer
        Dim shangtou As CadLib.PointDouble
        Dim rStart As Double, rEnd As Double
        Dim strcp As String
        ' With no girder or an empty crossing list nothing runs: colLen and colArea stay as the
        ' caller passed them and no total is reset.
        If Not girderElem Is Nothing AndAlso Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
            tmpCol = New Collection
            ' colLen and colArea are replaced and bigger and relater restart at zero. CrossArea,
            ' subGirder and subRelater are only ever added to, so they keep and build on whatever
            ' the caller passed in.
            colLen = New Collection
            colArea = New Collection
            bigger = 0
            relater = 0
            crossBlock = Nothing
            resultCol = New Collection
            '取得梁的起始点
            girderSp = New CadLib.PointDouble
            girderEp = New CadLib.PointDouble
            ' The current girder's axis end points are read once; rStart and rEnd are later
            ' measured against the line through them, and girderSp is also the reference point for
            ' moving griderCal before the second pass.
            MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girderElem).GetBegEndPoint(girderSp, girderEp)
            '取得梁的图形 
            girderArea = Nothing
            ' girderArea is the current girder's outline; a crossing only counts when this outline
            ' overlaps the cross girder's outline.
            girderArea = BaseGraphy.ConstructGirderAreaObj(girderElem)
            girderHigh = 0
            girderBottomHeight = 0
            ' girderHigh and girderBottomHeight are the upper and lower height values of the
            ' current girder; their difference, len_, is the depth compared with each cross
            ' girder's depth below.
            Call MemoryProperDataClass.GetGirderUDHeight(m_doc, girderElem, girderHigh, girderBottomHeight)
            ' First pass: griderCal is intersected in the position the caller gave it.
            For Each crossGirder As Element In colCrossGirder
                crossSp = New CadLib.PointDouble : crossEp = New CadLib.PointDouble
                MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirder).GetBegEndPoint(crossSp, crossEp)
                crossBlock = BaseGraphy.ConstructGirderAreaObj(crossGirder)
                resultCol.Clear()

                '取得相交的长度
                If GraphicsMathLib.ComponentMath.LineArea(griderCal, crossBlock, resultCol) > 0 Then
                    If True Then
                        plano = Nothing
                        ' plano is the piece of griderCal that lies inside the cross girder. For a
                        ' polyline it is the straight segment between the two intersection points.
                        ' For an arc it is an arc with the same centre and radius between the
                        ' angles of those points. Any other block type leaves plano as Nothing.
                        If TypeOf griderCal Is CadLib.PolyLineBlock Then
                            plano = GraphicsMathLib.LayerObjectClass.ConstructGraphy(New CadLib.PointDouble(resultCol(1), resultCol(2)), New CadLib.PointDouble(resultCol(3), resultCol(4)))
                        ElseIf TypeOf griderCal Is CadLib.ArcBlock Then
                            Dim oriPt = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(griderCal.DblMbr)
                            Dim radius = GraphicsMathLib.ComponentMath.GetRadiusByMbr(griderCal.DblMbr)
                            ' In the arc case the intersection coordinates are rounded to integers
                            ' by CInt before their angles about the arc centre are taken; the
                            ' polyline case uses them unrounded.
                            Dim angle1 = GraphicsMathLib.ComponentMath.GetLineAngle(New CadLib.PointDouble(CInt(resultCol(1)), CInt(resultCol(2))), oriPt)
                            Dim angle2 = GraphicsMathLib.ComponentMath.GetLineAngle(New CadLib.PointDouble(CInt(resultCol(3)), CInt(resultCol(4))), oriPt)
                            plano = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(oriPt, radius, angle1, angle2)
                        End If
                        '如果梁的起点与终点的连线与面积不相交，那么不作考虑
                        If Not GraphicsMathLib.OverlayClass.IsOverGraphy(girderArea, crossBlock) Then
                        Else
                            '过滤掉被柱子包含的面积
                            mX = 0
                            ' When Poleobjs is Nothing, no crossing is dropped for lying inside a
                            ' pole.
                            If Not Poleobjs Is Nothing Then
                                For mX = 0 To Poleobjs.Length - 1
                                    If GraphicsMathLib.LayerObjectClass.IsFullContain(Poleobjs(mX), plano) Then
                                        Exit For
                                    End If
                                Next
                                ' If no pole contains plano, the For loop runs to its end and
                                ' leaves mX equal to Poleobjs.Length. So mX below that length
                                ' means the loop left early on a containing pole, and this cross
                                ' girder is skipped.
                                If mX < Poleobjs.Length Then
                                    '交叉的面积被柱子包含，所以不处理该交叉的梁面
                                    Continue For
                                End If
                            End If
                            '长梁的起始点
                            stSp = New CadLib.PointDouble : [stEp] = New CadLib.PointDouble
                            stLine = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirder)
                            stLine.GetBegEndPoint(stSp, [stEp])
                            ' shangtou is the second intersection point; if it coincides with
                            ' either end of the cross girder's axis, the crossing lies at that
                            ' girder's end and is skipped.
                            shangtou = New CadLib.PointDouble(resultCol(3), resultCol(4))
                            '梁的起始点或终点与锓边线形成的垂线不与跨梁的面积相交，那么就不作处理
                            If GraphicsMathLib.ComponentMath.IsSamePoint(stSp, shangtou) OrElse GraphicsMathLib.ComponentMath.IsSamePoint([stEp], shangtou) Then Continue For
                            '判断是否存在锓边不相等的情况
                            highbottom = 0 : lowbottom = 0
                            Call MemoryProperDataClass.GetGirderUDHeight(m_doc, crossGirder, highbottom, lowbottom)
                            ' Both heights are rounded to whole numbers, so len1 and len_ are
                            ' integer depths and the 0.01 tolerance below passes only when they
                            ' are equal. Example: a girder at 800 over 200 and a cross girder at
                            ' 800 over 200 both give 600.
                            lowbottom = CInt(lowbottom) : highbottom = CInt(highbottom)
                            '相邻比较梁的锓边厚度
                            len1 = CInt(highbottom - lowbottom) : len_ = CInt(girderHigh - girderBottomHeight)
                            '与短梁的起始面到与梁面的垂直的距离（用于计算与短梁的净跨，假如短梁与长梁的相交面积与长梁的起终点连线面相交的话)
                            rStart = 0 : rEnd = 0
                            ' rStart and rEnd are the distances from the cross girder's start and
                            ' end points to the current girder's axis line. They pick the record
                            ' label below. With width = 240, both must exceed 120 for the
                            ' cross-span label; otherwise the column-beam label is used.
                            rStart = GraphicsMathLib.ComponentMath.GetPtToLine(girderSp, girderEp, crossSp)
                            rEnd = GraphicsMathLib.ComponentMath.GetPtToLine(girderSp, girderEp, crossEp)
                            ' girderxs and crosspoleName become the third and fourth items of
                            ' every record written for this crossing.
                            girderxs = GriderClass.GetGirderXS(stLine, crossGirder)
                            crosspoleName = crossGirder.Name

                            ' Equal depths: the whole crossing length counts as a girder-head
                            ' length and contributes no area.
                            If Math.Abs(len1 - len_) < 0.01 Then
                                '锓边厚度相等时
                                leng = CInt(GraphicsMathLib.ComponentMath.CalcDistance(resultCol(1), resultCol(2), resultCol(3), resultCol(4)))
                                ' Worked example: intersection points (0,0) and (300,400) give
                                ' leng = 500, which is added to relater. It is then added to
                                ' bigger when IsBigger holds for the two girders, and to
                                ' subRelater when it does not.
                                relater = relater + leng : CrossArea += 0#
                                '相邻或跨梁大于当前梁
                                If IsBigger(girderElem, crossGirder) Then bigger = bigger + leng
                                '相邻或跨梁小于对比梁
                                If Not IsBigger(girderElem, crossGirder) Then subRelater = subRelater + leng
                                '长梁的边线到短梁的起终面的距离均大于墙体宽度的一般，则表明不是与柱子相碰
                                If rStart > width / 2 And rEnd > width / 2 Then
                                    '添加长度
                                    colLen.Add("跨梁梁头长度", , , )
                                    ' colLen records are five items each: label, length, girderxs,
                                    ' crossing girder name, and a final length. Anything reading
                                    ' colLen has to step through it in groups of five.
                                    colLen.Add(leng, , , )
                                    colLen.Add(girderxs, , , )
                                    colLen.Add(crosspoleName, , , )
                                    '是否为有装饰角梁
                                    If IsHavaGirderDecorate(girderElem, curEle) Then colLen.Add(leng, , , ) Else colLen.Add(0, , , )
                                Else
                                    ' In the column-beam record the fifth item is always leng. In
                                    ' the cross-span record it is leng only when
                                    ' IsHavaGirderDecorate holds for the girder and curEle, and 0
                                    ' otherwise.
                                    colLen.Add("柱梁相交梁头长度", , , )
                                    colLen.Add(leng, , , )
                                    colLen.Add(girderxs, , , )
                                    colLen.Add(crosspoleName, , , )
                                    colLen.Add(leng, , , )
                                End If
                            Else
                                '锓边厚度不要等时的处理
                                leng = 0 : j = 0
                                ' IsCross decides whether the two girders' height values cross and
                                ' sets j. The code below compares j with the girder depth and
                                ' multiplies it by the length. When IsCross returns False, the
                                ' cross girder adds nothing in this pass.
                                If BaseGraphy.IsCross(girderHigh, girderBottomHeight, highbottom, lowbottom, j) Then
                                    ' When j is within 0.1 of the current girder's full depth, the
                                    ' crossing is booked as a length as in the equal-depth case.
                                    ' Here, though, it goes to bigger, subGirder and subRelater
                                    ' together instead of choosing by IsBigger.
                                    If Math.Abs(j - (girderHigh - girderBottomHeight)) < 0.1 Then
                                        leng = CInt(GraphicsMathLib.ComponentMath.CalcDistance(resultCol(1), resultCol(2), resultCol(3), resultCol(4)))
                                        relater = relater + leng : CrossArea += 0# : bigger = bigger + leng
                                        ' subGirder grows only in this branch, so it totals the
                                        ' lengths of crossings whose depths differ but whose j
                                        ' equals the current girder's depth.
                                        subGirder = subGirder + leng : subRelater = subRelater + leng
                                        '长梁的边线到短梁的起终面的距离均大于墙体宽度的一般，则表明不是与柱子相碰
                                        If rStart > width / 2 And rEnd > width / 2 Then
                                            '添加长度
                                            colLen.Add("跨梁梁头长度", , , )
                                            colLen.Add(leng, , , )
                                            colLen.Add(girderxs, , , )
                                            colLen.Add(crosspoleName, , , )
                                            '是否为有装饰角梁
                                            If IsHavaGirderDecorate(girderElem, curEle) Then colLen.Add(leng, , , ) Else colLen.Add(0, , , )
                                        Else
                                            colLen.Add("柱梁相交梁头长度", , , )
                                            colLen.Add(leng, , , )
                                            colLen.Add(girderxs, , , )
                                            colLen.Add(crosspoleName, , , )
                                            colLen.Add(leng, , , )
                                        End If
                                    Else
                                        '添加长度
                                        leng = CInt(GraphicsMathLib.ComponentMath.CalcDistance(resultCol(1), resultCol(2), resultCol(3), resultCol(4)))
                                        ' Partial-depth crossing: the length is measured but not
                                        ' added to relater; it is turned into an area instead.
                                        relater = relater + 0
                                        ' Only the part of j above the board thickness counts.
                                        ' With leng = 500, j = 400 and boardPly = 120, the area
                                        ' added is 500 * 280 = 140000. If j is 120 or less,
                                        ' nothing is added and no colArea record is written.
                                        If j <= boardPly Then
                                            CrossArea = CrossArea + leng * 0
                                        Else
                                            CrossArea = CrossArea + leng * (j - boardPly)
                                            ' strcp is the readable formula for the area, built
                                            ' from CTDbl of each value divided by 1000. In the
                                            ' example it has the form 0.5*(0.4-0.12) in CTDbl
                                            ' text, and when boardPly is 0 the subtraction and
                                            ' brackets are left out.
                                            strcp = ""
                                            '长度横截面图
                                            If rStart > width / 2 And rEnd > width / 2 Then
                                                '添加长度
                                                colArea.Add("跨梁梁头长度", , , )
                                                ' colArea records are also five items: label, area,
                                                ' girderxs, crossing girder name and the formula
                                                ' text.
                                                colArea.Add(leng * (j - boardPly), , , )
                                                colArea.Add(girderxs, , , )
                                                colArea.Add(crosspoleName, , , )
                                                If boardPly = 0 Then strcp = CTDbl(leng / 1000) & "*" & CTDbl(j / 1000) Else strcp = CTDbl(leng / 1000) & "*(" & CTDbl(j / 1000) & "-" & CTDbl(boardPly / 1000) & ")"
                                                colArea.Add(strcp, , , )
                                                ' Only a cross-span area record puts the cross
                                                ' girder's id into tmpCol; a column-beam area record
                                                ' does not, so that girder is still open to the
                                                ' second pass.
                                                tmpCol.Add(crossGirder.Id.IntegerValue)
                                            Else
                                                colArea.Add("柱梁相交梁头长度", , , )
                                                colArea.Add(leng * (j - boardPly), , , )
                                                colArea.Add(girderxs, , , )
                                                colArea.Add(crosspoleName, , , )
                                                If boardPly = 0 Then strcp = CTDbl(leng / 1000) & "*" & CTDbl(j / 1000) Else strcp = CTDbl(leng / 1000) & "*(" & CTDbl(j / 1000) & "-" & CTDbl(boardPly / 1000) & ")"
                                                colArea.Add(strcp, , , )
                                            End If
                                        End If
                                    End If
                                Else
                                    ' A cross girder whose height values do not cross the current
                                    ' girder's is skipped with nothing booked.
                                    Continue For
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            '整体向上平移一个墙体宽度
            '墙体的宽度
            griderCal = GraphicsMathLib.LayerObjectClass.GetMoveObj(griderCal, width, girderSp)
            If True Then '判断可以不与柱子相相交
                If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
                    For Each crossGirder As Element In colCrossGirder
                        ' tmpCol was created at the start, so in practice only its count matters
                        ' here; an empty tmpCol lets every cross girder through to the class-name
                        ' check.
                        If Not tmpCol Is Nothing And tmpCol.Count > 0 Then
                            Dim isFind As Boolean = False
                            Dim idx As Integer
                            ' The scan does not stop at the first match; any match sets isFind,
                            ' and the girder is skipped.
                            For idx = 1 To tmpCol.Count
                                If crossGirder.Id.IntegerValue = tmpCol(idx) Then
                                    isFind = True
                                End If
                            Next
                            If isFind Then Continue For
                        End If
                        ' The second pass only takes cross girders whose class name, read through
                        ' GetComponentClassName with the given extension-data key, is GRIDER_2,
                        ' GRIDER_3, GRIDER_4 or JIAONIU4.
                        Dim strGirderClassName = MemoryProperDataClass.GetComponentClassName(crossGirder, m_doc, "利用扩展数据")
                        If strGirderClassName = GRIDER_2 OrElse strGirderClassName = GRIDER_3 OrElse strGirderClassName = GRIDER_4 OrElse strGirderClassName = JIAONIU4 Then
                            '取得跨梁的起始点
                            sp = New CadLib.PointDouble : ep = New CadLib.PointDouble
                            ' sp and ep take the role crossSp and crossEp had in the first pass
                            ' and feed rStart and rEnd below.
                            MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirder).GetBegEndPoint(sp, ep)
                            crossBlock = BaseGraphy.ConstructGirderAreaObj(crossGirder)
                            resultCol.Clear()
                            '取得相交的长度
                            If GraphicsMathLib.ComponentMath.LineArea(griderCal, crossBlock, resultCol) > 0 Then
                                ' The intersection is taken against the moved griderCal, so plano,
                                ' shangtou and every length in this pass come from the offset
                                ' position.
                                plano = Nothing
                                If TypeOf griderCal Is CadLib.PolyLineBlock Then
                                    plano = GraphicsMathLib.LayerObjectClass.ConstructGraphy(
                                        New CadLib.PointDouble(resultCol(1), resultCol(2)), New CadLib.PointDouble(resultCol(3), resultCol(4)))
                                ElseIf TypeOf griderCal Is CadLib.ArcBlock Then
                                    Dim oriPt = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(griderCal.DblMbr)
                                    Dim radius = GraphicsMathLib.ComponentMath.GetRadiusByMbr(griderCal.DblMbr)
                                    Dim angle1 = GraphicsMathLib.ComponentMath.GetLineAngle(New CadLib.PointDouble(CInt(resultCol(1)), CInt(resultCol(2))), oriPt)
                                    Dim angle2 = GraphicsMathLib.ComponentMath.GetLineAngle(New CadLib.PointDouble(CInt(resultCol(3)), CInt(resultCol(4))), oriPt)
                                    plano = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(oriPt, radius, angle1, angle2)
                                End If
                                ' Same overlap rule as the first pass, written as a positive test:
                                ' a cross girder whose outline misses girderArea is skipped.
                                If GraphicsMathLib.OverlayClass.IsOverGraphy(girderArea, crossBlock) Then
                                    '过滤掉被柱子包含的面积
                                    mX = 0
                                    If Not Poleobjs Is Nothing Then
                                        For mX = 0 To Poleobjs.Length - 1
                                            If GraphicsMathLib.LayerObjectClass.IsFullContain(Poleobjs(mX), plano) Then
                                                Exit For
                                            End If
                                        Next
                                        ' As in the first pass, mX below Poleobjs.Length means a
                                        ' pole fully contains plano, so this cross girder is
                                        ' skipped.
                                        If mX < Poleobjs.Length Then
                                            '交叉的面积被柱子包含，所以不处理该交叉的梁面
                                            Continue For
                                        End If
                                    End If
                                    '长梁的起始点
                                    stSp = New CadLib.PointDouble : [stEp] = New CadLib.PointDouble
                                    stLine = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirder)
                                    stLine.GetBegEndPoint(stSp, [stEp])
                                    ' A crossing whose second intersection point falls on either
                                    ' end of the cross girder's axis is skipped here too.
                                    shangtou = New CadLib.PointDouble(resultCol(3), resultCol(4))
                                    '梁的起始点或终点与锓边线形成的垂线不与跨梁的面积相交，那么就不作处理
                                    If GraphicsMathLib.ComponentMath.IsSamePoint(stSp, shangtou) OrElse GraphicsMathLib.ComponentMath.IsSamePoint([stEp], shangtou) Then Continue For
                                    '判断是否存在锓边不相等的情况
                                    highbottom = 0 : lowbottom = 0
                                    Call MemoryProperDataClass.GetGirderUDHeight(m_doc, crossGirder, highbottom, lowbottom)
                                    lowbottom = CInt(lowbottom) : highbottom = CInt(highbottom)
                                    '相邻比较梁的锓边厚度
                                    len1 = CInt(highbottom - lowbottom) : len_ = CInt(girderHigh - girderBottomHeight)
                                    '与短梁的起始面到与梁面的垂直的距离（用于计算与短梁的净跨，假如短梁与长梁的相交面积与长梁的起终点连线面相交的话)
                                    rStart = 0 : rEnd = 0
                                    rStart = GraphicsMathLib.ComponentMath.GetPtToLine(girderSp, girderEp, sp)
                                    rEnd = GraphicsMathLib.ComponentMath.GetPtToLine(girderSp, girderEp, ep)
                                    girderxs = GriderClass.GetGirderXS(stLine, crossGirder)
                                    crosspoleName = crossGirder.Name
                                    ' From here the branches repeat the first pass and add to the
                                    ' same totals and collections. A girder not in tmpCol can
                                    ' therefore contribute in both passes.
                                    If Math.Abs(len1 - len_) < 0.01 Then

                                        '锓边厚度相等时
                                        leng = CInt(GraphicsMathLib.ComponentMath.CalcDistance(resultCol(1), resultCol(2), resultCol(3), resultCol(4)))
                                        ' Equal depths again add leng to relater and split it
                                        ' between bigger and subRelater according to IsBigger.
                                        relater = relater + leng : CrossArea += 0#
                                        '相邻或跨梁大于当前梁
                                        If IsBigger(girderElem, crossGirder) Then bigger += leng
                                        '相邻或跨梁小于对比梁
                                        If Not IsBigger(girderElem, crossGirder) Then
                                            subRelater = subRelater + leng
                                        End If
                                        '长梁的边线到短梁的起终面的距离均大于墙体宽度的一般，则表明不是与柱子相碰
                                        If rStart > width / 2 And rEnd > width / 2 Then
                                            '添加长度
                                            colLen.Add("跨梁梁头长度", , , )
                                            colLen.Add(leng, , , )
                                            colLen.Add(girderxs, , , )
                                            colLen.Add(crosspoleName, , , )
                                            '是否为有装饰角梁
                                            If IsHavaGirderDecorate(girderElem, curEle) Then
                                                ' The fifth colLen item is leng only when the
                                                ' current girder is decorated per
                                                ' IsHavaGirderDecorate; otherwise 0 keeps the record
                                                ' at five items.
                                                colLen.Add(leng, , , )
                                            Else
                                                colLen.Add(0, , , )
                                            End If
                                        Else
                                            '添加长度
                                            colLen.Add("柱梁相交梁头长度", , , )
                                            colLen.Add(leng, , , )
                                            colLen.Add(girderxs, , , )
                                            colLen.Add(crosspoleName, , , )
                                            ' Column-beam records carry leng as their fifth item
                                            ' whatever IsHavaGirderDecorate would return.
                                            colLen.Add(leng, , , )
                                        End If
                                    Else
                                        '锓边厚度不要等时的处理
                                        leng = 0 : j = 0
                                        If BaseGraphy.IsCross(girderHigh, girderBottomHeight, highbottom, lowbottom, j) Then
                                            ' A full-depth j within 0.1 books the length to
                                            ' bigger, subGirder and subRelater together, as in the
                                            ' first pass.
                                            If Math.Abs(j - (girderHigh - girderBottomHeight)) < 0.1 Then
                                                leng = CInt(GraphicsMathLib.ComponentMath.CalcDistance(resultCol(1), resultCol(2), resultCol(3), resultCol(4)))
                                                relater = relater + leng : CrossArea += 0# : bigger = bigger + leng
                                                ' subGirder and subRelater keep accumulating on top
                                                ' of what the first pass and the caller already put
                                                ' there.
                                                subGirder = subGirder + leng : subRelater = subRelater + leng
                                                '长梁的边线到短梁的起终面的距离均大于墙体宽度的一般，则表明不是与柱子相碰
                                                If rStart > width / 2 And rEnd > width / 2 Then
                                                    '添加长度
                                                    colLen.Add("跨梁梁头长度", , , )
                                                    colLen.Add(leng, , , )
                                                    colLen.Add(girderxs, , , )
                                                    colLen.Add(crosspoleName, , , )
                                                    '是否为有装饰角梁
                                                    If IsHavaGirderDecorate(girderElem, curEle) Then
                                                        colLen.Add(leng, , , )
                                                    Else
                                                        colLen.Add(0, , , )
                                                    End If
                                                Else
                                                    '添加长度
                                                    colLen.Add("柱梁相交梁头长度", , , )
                                                    colLen.Add(leng, , , )
                                                    colLen.Add(girderxs, , , )
                                                    colLen.Add(crosspoleName, , , )
                                                    colLen.Add(leng, , , )
                                                End If
                                            Else
                                                '添加长度
                                                leng = CInt(GraphicsMathLib.ComponentMath.CalcDistance(resultCol(1), resultCol(2), resultCol(3), resultCol(4)))
                                                relater = relater + 0
                                                ' With j at or below boardPly, the area term is zero
                                                ' and neither colArea nor tmpCol changes.
                                                If j <= boardPly Then
                                                    CrossArea = CrossArea + leng * 0
                                                Else
                                                    CrossArea = CrossArea + leng * (j - boardPly)
                                                    strcp = ""
                                                    '长度横截面图
                                                    If rStart > width / 2 And rEnd > width / 2 Then
                                                        '添加长度
                                                        colArea.Add("跨梁梁头长度", , , )
                                                        colArea.Add(leng * (j - boardPly), , , )
                                                        colArea.Add(girderxs, , , )
                                                        colArea.Add(crosspoleName, , , )
                                                        ' The formula text again divides each value by 1000
                                                        ' before CTDbl and drops the boardPly term when it
                                                        ' is 0.
                                                        If boardPly = 0 Then strcp = CTDbl(leng / 1000) & "*" & CTDbl(j / 1000) Else strcp = CTDbl(leng / 1000) & "*(" & CTDbl(j / 1000) & "-" & CTDbl(boardPly / 1000) & ")"
                                                        colArea.Add(strcp, , , )
                                                    Else
                                                        colArea.Add("柱梁相交梁头长度", , , )
                                                        ' The second item is the same product added to
                                                        ' CrossArea just above, so summing colArea's second
                                                        ' items across both passes matches what this call
                                                        ' added to CrossArea.
                                                        colArea.Add(leng * (j - boardPly), , , )
                                                        colArea.Add(girderxs, , , )
                                                        colArea.Add(crosspoleName, , , )
                                                        If boardPly = 0 Then strcp = CTDbl(leng / 1000) & "*" & CTDbl(j / 1000) Else strcp = CTDbl(leng / 1000) & "*(" & CTDbl(j / 1000) & "-" & CTDbl(boardPly / 1000) & ")"
                                                        colArea.Add(strcp, , , )
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' A cross girder whose height values do not cross is
                                            ' skipped in the second pass as well.
                                            Continue For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

End Class
