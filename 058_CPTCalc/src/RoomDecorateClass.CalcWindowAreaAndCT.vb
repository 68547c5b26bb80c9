' Measures how much of a wall face in a room is taken up by doors, windows and openings, and
' decides for each counted element whether an element of colCT sits against it. CalcWindowArea
' walks the candidate elements and keeps those whose vertical extent overlaps the height range of
' curEle. It intersects each kept element's outline with the given boundary graphic and adds width
' times overlapped height to the result, to a text formula, to parallel width/height arrays and to
' a flat parameter collection. For each counted element it calls GetCTByWindow, which finds a
' colCT element at the window's height whose area crosses the window. That method looks up the
' element's wall through GetCTAttachWall and leaves the final test to GetCTOutWall, which thins
' its points with DeleteSamePs. Element ids recorded in QM3DCheckIdClass.colMCD persist between
' calls, so an opening already counted is skipped later.
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports BaseControlLib
Imports CadLib
Imports CPTCalc.GraphicsBaseModule
Imports DevExpress.XtraTreeList
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitLib
Imports TJReportData
Imports Application = Autodesk.Revit.ApplicationServices.Application
Imports DocumentData = ElevationLib.DocumentData
Imports Opening = Autodesk.Revit.DB.Opening
Imports Point = System.Windows.Point

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    '吐口  CrossMCD
    '窗户  CrossMCD

    '遮封 Up

    Private Function CalcWindowArea(colCrossMCD As Collection, crossObj As GraphicsBlock, hostWall As Element, ByRef WindowsParam As Collection,
                                    ByRef windowAreaFormula As String, ByRef widths() As Double, ByRef heights() As Double, condition As Double,
                                     ByRef QM3DCheckIdClass As QM3DCheckIdClass, Optional isWQM As Boolean = False) As Double
        ' The formula is reset first, so a ByRef value passed in never leaks into the result. An
        ' empty or missing candidate collection returns 0 with an empty formula.
        windowAreaFormula = ""
        Dim WinArea As Double = 0
        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            Return 0
        End If
        ' Entries are only appended to WindowsParam, never cleared, so anything the caller already
        ' placed there is kept ahead of the new groups.
        If WindowsParam Is Nothing Then
            WindowsParam = New Collection
        End If
        ' Revit's Wall.Width is in feet; multiplying by 304.8 gives millimetres, so 0.656 ft
        ' becomes about 200. The value is repeated as the first entry of every group this call
        ' adds.
        Dim wallIndex As Double = CType(hostWall, Wall).Width * 304.8

        Dim WindowHeight As Double = 0
        Dim sillHeight As Integer = 0 '窗台高
        Dim ceilHeight As Integer = 0

        ' The height range of curEle is the band every door, window or opening must overlap before
        ' it can be counted.
        GetWallAbsoluteUDHeight(m_doc, curEle, sillHeight, ceilHeight)

        For jj = 1 To colCrossMCD.Count
            Dim oEle As Element = colCrossMCD(jj)
            ' Ids are stored as strings in colMCD, so an element counted by an earlier call, or
            ' earlier in this loop, is skipped.
            If QM3DCheckIdClass.colMCD.Contains(oEle.Id.IntegerValue.ToString()) Then   '添加防止重复计算窗户
                Continue For
            End If
            Dim tmpWinGraphy As GraphicsBlock
            '取开口的宿主墙
            Dim hostEle As Element = Nothing
            If TypeOf oEle Is FamilyInstance Then
                hostEle = CType(oEle, FamilyInstance).Host
            ElseIf TypeOf oEle Is Opening Then
                hostEle = CType(oEle, Opening).Host
            End If
            ' A Wall element passes without a host. A family instance or Opening whose Host is
            ' Nothing, and any other element type, is ignored.
            If Not hostEle Is Nothing OrElse TypeOf oEle Is Wall Then
                Dim CompClsName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(oEle, m_doc, SfwLngTransfer(ConstValue.CompType_DoorL))

                '这里改成所有的同层窗，不能筛掉外窗
                If CompClsName = SfwLngTransfer(ConstValue.CompType_Door) OrElse CompClsName = SfwLngTransfer(ConstValue.CompType_Window) OrElse TypeOf oEle Is Opening Then
                    Dim crossYNum As Integer = 0 '相交个数
                    Dim thisHeight As Integer = 0
                    Dim bottomHeight As Integer = 0
                    ' thisHeight and bottomHeight receive the element's vertical extent and feed
                    ' both overlap tests below.
                    GetMCDRealUDHeight(m_doc, oEle, thisHeight, bottomHeight)
                    ' On an outer wall face, the element must also overlap the host wall's own
                    ' height range, otherwise it is skipped before the curEle test.
                    If isWQM Then
                        '外墙面，跟内墙同层的洞口不计入总长度
                        Dim wallBottomHeight As Integer = 0
                        Dim wallThisHeight As Integer = 0
                        GetWallAbsoluteUDHeight(hostWall.Document, hostWall, wallBottomHeight, wallThisHeight)
                        Dim isCrossW As Integer = 0
                        If Not IsCross(wallBottomHeight, wallThisHeight, thisHeight, bottomHeight, isCrossW) Then
                            Continue For
                        End If
                    End If
                    ' crossYNum is filled by IsCross and used below as the overlapped height that
                    ' multiplies the crossing length.
                    If IsCross(sillHeight, ceilHeight, thisHeight, bottomHeight, crossYNum) Then  '动态判断窗和跟他赏赐的房间是不是同层 2014-8-29

                        '包含墙洞口
                        '（相同的符号）

                        '取墙洞口的外轮廓，或有效楼板部分   获取构件轮廓

                        tmpWinGraphy = Nothing
                        ' The outline comes from a different builder for each kind of element: the
                        ' location graphic for walls, the hole outline for Opening, and the
                        ' door/window outline otherwise.
                        If TypeOf oEle Is Wall Then
                            '洞口
                            tmpWinGraphy = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, oEle)
                        ElseIf TypeOf oEle Is Opening Then
                            tmpWinGraphy = ConstructHoleLocation(m_doc, oEle)
                        Else
                            tmpWinGraphy = ConstructDoorWindowLocation(m_doc, oEle)
                        End If

                        If Not tmpWinGraphy Is Nothing Then
                            Dim partGraphy As GraphicsBlock = Nothing

                            '【计算与当前房间边线相交的线段】(房间的图元,门窗的图元)
                            partGraphy = LayerObjectClass.GetCrossPartObj(tmpWinGraphy, crossObj)

                            ' partGraphy is the stretch of the element outline lying on the
                            ' boundary crossObj; a zero length means the element does not touch
                            ' this face.
                            If Not partGraphy Is Nothing AndAlso partGraphy.CalcLen > 0 Then

                                ' Doors and wall elements are always counted, while windows and
                                ' Opening elements are counted only when their area exceeds
                                ' condition. For example, 600 × 500 = 300000 is counted only if
                                ' condition is below 300000.
                                If (CompClsName <> SfwLngTransfer(ConstValue.CompType_Window) AndAlso Not TypeOf oEle Is Opening) OrElse partGraphy.CalcLen * crossYNum > condition Then
                                    WinArea += partGraphy.CalcLen * crossYNum

                                    ' Both arrays grow by one slot per counted element, so
                                    ' widths(i) and heights(i) always describe the same element.
                                    If widths Is Nothing Then
                                        ReDim widths(0 To 0)
                                        ReDim heights(0 To 0)
                                    Else
                                        ReDim Preserve widths(0 To widths.Length)
                                        ReDim Preserve heights(0 To heights.Length)
                                    End If
                                    widths(widths.Length - 1) = partGraphy.CalcLen
                                    heights(heights.Length - 1) = crossYNum  ' 2014-8-3 已经限制高度跟窗一样
                                    ' Millimetre values are divided by 1000, so each term reads as
                                    ' width*height in metres; the trailing "+" is trimmed after
                                    ' the loop.
                                    windowAreaFormula &= CTDbl(partGraphy.CalcLen / 1000) & "*" & CTDbl(crossYNum / 1000) & "+"
                                    ' By default the value is a full perimeter. For a 1500-wide
                                    ' element crossing fully with a full 1800 overlap, it is
                                    ' 2·1800 + 2·1500 = 6600. If the overlap is not the full
                                    ' height, the width counts once; if the outline only partly
                                    ' lies on the boundary, the height counts once.
                                    Dim SideDirectionHeightRevit As Double = crossYNum * 2
                                    Dim SideDirectionWidthRevit As Double = partGraphy.CalcLen * 2
                                    If crossYNum <> (thisHeight - bottomHeight) Then
                                        SideDirectionWidthRevit = partGraphy.CalcLen
                                    End If
                                    If tmpWinGraphy.CalcLen <> partGraphy.CalcLen Then  '取門一個邊長
                                        SideDirectionHeightRevit = crossYNum
                                    End If
                                    WindowHeight = SideDirectionHeightRevit + SideDirectionWidthRevit '2015-2-9 窗台高大于窗的实际高度加窗的宽
                                    ' Each counted element appends exactly six entries in this
                                    ' order: wall thickness, WindowHeight, lowH, highH, the colCT
                                    ' length and the element id. Readers must step through the
                                    ' collection in groups of six.
                                    WindowsParam.Add(wallIndex)
                                    WindowsParam.Add(WindowHeight)
                                    Dim lowH As Integer = 0
                                    Dim highH As Integer = 0
                                    lowH = 0
                                    ' lowH takes the type's minimum-height parameter only when the
                                    ' value is numeric; otherwise it stays 0. highH is always 0.
                                    Dim minHeightStr As String = GetProperValue(oEle.Document.GetElement(oEle.GetTypeId), oEle.Document, SfwLngTransfer(ConstValue.constCPTCalc_MinHeight))
                                    If Not minHeightStr Is Nothing AndAlso IsNumeric(minHeightStr) Then
                                        lowH = CInt(minHeightStr)
                                    End If
                                    highH = 0
                                    WindowsParam.Add(lowH)
                                    WindowsParam.Add(highH)
                                    ' The fifth entry holds the crossing length only when
                                    ' GetCTByWindow accepts the element, and 0 otherwise.
                                    If GetCTByWindow(m_doc, m_app, oEle) Then
                                        WindowsParam.Add(partGraphy.CalcLen)
                                    Else
                                        WindowsParam.Add(0)
                                    End If
                                    WindowsParam.Add(oEle.Id.IntegerValue)
                                    ' Only counted elements are recorded; elements rejected by the
                                    ' height or area tests can still be counted by a later call.
                                    If Not QM3DCheckIdClass.colMCD.Contains(oEle.Id.IntegerValue.ToString()) Then

                                        QM3DCheckIdClass.colMCD.Add(oEle.Id.IntegerValue, oEle.Id.IntegerValue.ToString())
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Removes the single trailing "+" left by the last appended term.
        If windowAreaFormula.Length > 0 Then
            windowAreaFormula = windowAreaFormula.Substring(0, windowAreaFormula.Length - 1)
        Else
            windowAreaFormula = String.Empty
        End If
        '返回相交面积 calArea
        Return WinArea
    End Function
    ''' <summary>
    ''' 判断是否是有效的窗，衣柜，吊柜扣减，要看柜子是否与窗在同一直线上
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="window"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCTByWindow(doc As Document, app As Application, window As Element) As Boolean
        ' realHeight receives the second height output of GetMCDRealUDHeight, the same slot that
        ' CalcWindowArea reads as bottomHeight.
        Dim realHeight As Double = 0 '这个不能要实际高度，要看类型里边的底高程
        If colCT Is Nothing OrElse colCT.Count = 0 Then
            Return False
        End If
        GetMCDRealUDHeight(doc, window, 0, realHeight)
        For Each item As Element In colCT
            Dim cttHeight As Double = 0
            GetQFAbsoluteUDHeight(doc, m_app, item, 0, cttHeight)
            Dim ph As Double = Math.Abs(realHeight - cttHeight)
            ' The window and the colCT element are treated as level when these heights differ by
            ' less than 10.
            If ph < 10 Then '判断窗和柜子在同一直线上
                Dim WinObject As GraphicsBlock = ConstructDoorWindowLocation(doc, window)
                If Not WinObject Is Nothing Then
                    Dim CTObj As GraphicsBlock = Nothing
                    GetComponentAreaGraphy(doc, app, item, CTObj)
                    ' The element only qualifies when the window outline actually crosses its area
                    ' graphic.
                    If GraphyMath.GetLineAreaCrossLen(WinObject, CTObj) > 0 Then
                        '此处说明窗户与吊柜有相交的情况 说明为有效窗 
                        Dim winCenterpt As PointDouble = New PointDouble()
                        ' The reference point is the begin point of the CurGraphy field, not of
                        ' the window outline built above.
                        CurGraphy.GetBegEndPoint(winCenterpt, New PointDouble)
                        '获取这个柜子所对应的基本墙
                        Dim ctOutWall As Element = GetCTAttachWall(item)
                        If ctOutWall Is Nothing Then
                            Return False
                        End If
                        Dim ctOutWallGraphy As GraphicsBlock = Nothing
                        GetLocationGraphy(doc, app, ctOutWall, ctOutWallGraphy)
                        Dim wallBPT As PointDouble = New PointDouble()
                        Dim wallEPT As PointDouble = New PointDouble()
                        ctOutWallGraphy.GetBegEndPoint(wallBPT, wallEPT)

                        Dim realPt() As PointDouble = Nothing

                        ' The first colCT element that passes the height and crossing tests
                        ' decides the answer; the remaining elements are not examined, whatever
                        ' the outcome.
                        If GetCTOutWall(item, CTObj, wallBPT, wallEPT, winCenterpt, realPt) Then
                            Return True
                        End If
                        Return False

                    End If
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' 柜子在墙外轮廓线上面，柜子降下的点不能在窗户中点过去，中间只有一段空隙
    ''' </summary>
    ''' <param name="ctElem"></param>
    ''' <param name="CTObj"></param>
    ''' <param name="wallBPT"></param>
    ''' <param name="wallEPT"></param>
    ''' <param name="curGraphyPt"></param>
    ''' <param name="realPt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCTOutWall(ctElem As Element, CTObj As GraphicsBlock, wallBPT As PointDouble, wallEPT As PointDouble, curGraphyPt As PointDouble, ByRef realPt As PointDouble()) As Boolean
        '先把柜子按照法线方向降到墙上，如果能与另外的线相交，那么就有效
        Dim ctAreaObj As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, ctElem)
        If ctAreaObj Is Nothing Then
            Return False
        End If
        Dim cteBPT As PointDouble = New PointDouble
        ctAreaObj.GetBegEndPoint(cteBPT, New PointDouble)
        ' moveDis is the perpendicular distance from the element line's first point to the wall
        ' line. A point 120 off the wall gives a shift of 120.
        Dim moveDis As Double = CalcDistance(NormalLineInterSect(cteBPT, wallBPT, wallEPT), cteBPT)
        ' The shifted line must still exist and must lie along the wall line, otherwise the
        ' element is not against this wall.
        Dim ctMoveAreaObj As GraphicsBlock = GetMoveObj(ctAreaObj, moveDis, wallBPT)
        If ctMoveAreaObj Is Nothing Then
            Return False
        End If
        Dim cutAreaObjBPt As PointDouble = New PointDouble
        Dim cutAreaObjEPt As PointDouble = New PointDouble
        ctMoveAreaObj.GetBegEndPoint(cutAreaObjBPt, cutAreaObjEPt)

        '判断是否是与墙轮廓线相切的线
        If Not IsLineCantionLine(wallBPT, wallEPT, cutAreaObjBPt, cutAreaObjEPt, False) Then
            Return False
        End If
        Dim ctPs() As PointDouble = Nothing
        ' Points are gathered only from PolyLineBlock members of a UnionBlock. For any other
        ' graphic ctPs stays Nothing, and the method returns False.
        If (TypeOf CTObj Is UnionBlock) Then

            Dim tmpObj As GraphicsBlock = Nothing
            Dim tmpPs() As PointDouble = Nothing
            For tmpNum As Integer = 1 To CType(CTObj, UnionBlock).data.Count
                tmpObj = CType(CTObj, UnionBlock).data(tmpNum)
                If (TypeOf tmpObj Is PolyLineBlock) Then
                    For ciList As Integer = 0 To CType(tmpObj, PolyLineBlock).ps.Length - 1
                        If tmpPs Is Nothing Then
                            ReDim tmpPs(0 To 0)
                        Else
                            ReDim Preserve tmpPs(0 To tmpPs.Length)
                        End If
                        tmpPs(tmpPs.Length - 1) = CType(tmpObj, PolyLineBlock).ps(ciList)
                    Next
                End If
            Next
            If Not tmpPs Is Nothing Then
                ' Duplicate corners and the two ends of the shifted line are dropped, leaving only
                ' the corners away from the wall.
                DeleteSamePs(tmpPs, cutAreaObjBPt, cutAreaObjEPt, ctPs)
            End If
        End If
        Dim wallCenterPT As PointDouble = NormalLineInterSect(curGraphyPt, wallBPT, wallEPT)
        Dim windowAngle As Double = GetLineAngle(curGraphyPt, wallCenterPT)
        ' The distance is rounded to an Integer here, and each corner distance is rounded with
        ' CInt before the comparison below.
        Dim minDistance As Integer = CalcDistance(curGraphyPt, wallCenterPT)

        Dim tmpCtCenterPt As PointDouble = New PointDouble
        Dim ctAngle As Double = 0
        If Not ctPs Is Nothing Then
            For i As Integer = 0 To ctPs.Length - 1
                tmpCtCenterPt = NormalLineInterSect(ctPs(i), wallBPT, wallEPT)
                ctAngle = GetLineAngle(ctPs(i), tmpCtCenterPt)

                ' A corner counts only when it lies on the same side of the wall as the reference
                ' point and farther from the wall than that point.
                If IsSameAngle1(windowAngle, ctAngle) Then
                    If CInt(CalcDistance(ctPs(i), tmpCtCenterPt)) > minDistance Then
                        If realPt Is Nothing Then
                            ReDim realPt(0 To 0)
                        Else
                            ReDim Preserve realPt(0 To realPt.Length)
                        End If
                        realPt(realPt.Length - 1) = ctPs(i)
                    End If
                End If
            Next
        End If
        ' Exactly two qualifying corners are required; one, three or none gives False.
        If realPt Is Nothing OrElse realPt.Length <> 2 Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' ps must hold at least one point, because ps(0) is copied unconditionally, even if it matches
    ''' a line end. For example, ps = A, B, A, C with C equal to midLinePt1 yields A, B.
    ''' </summary>
    Private Sub DeleteSamePs(ps() As PointDouble, midLinePt1 As PointDouble, midLinePt2 As PointDouble, ByRef newPs() As PointDouble)
        Dim isSamePt As Boolean = False
        ReDim newPs(0 To 0)
        newPs(0) = ps(0)
        For i As Integer = 1 To ps.Length - 1
            isSamePt = False
            For j As Integer = 0 To i - 1
                ' Each point is compared with the earlier entries of ps, not of newPs, so a
                ' repeated point is dropped even when its first occurrence was itself excluded.
                If IsSamePoint(ps(i), ps(j)) Then
                    isSamePt = True
                    Exit For
                End If
            Next
            If Not isSamePt AndAlso Not IsSamePoint(ps(i), midLinePt1) AndAlso Not IsSamePoint(ps(i), midLinePt2) Then
                ReDim Preserve newPs(0 To newPs.Length)
                newPs(newPs.Length - 1) = ps(i)
            End If
        Next

    End Sub
    ''' <summary>
    ''' 遮封依附的基本墙
    ''' </summary>
    ''' <param name="ctelem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCTAttachWall(ctelem As Element) As Element
        ' Without candidate walls in colWallLB, no wall can be found and Nothing is returned.
        If colWallLB Is Nothing OrElse colWallLB.Count = 0 Then
            Return Nothing
        End If
        If Not colWallLB Is Nothing AndAlso colWallLB.Count > 0 Then
            Dim sillHeight As Integer = 0
            Dim ceilHeight As Integer = 0
            ' The element's height range is written into ceilHeight and sillHeight in this
            ' argument order. It is then paired with each wall's range below.
            GetQFAbsoluteUDHeight(m_doc, m_app, ctelem, ceilHeight, sillHeight)
            Dim CTAreaObj As GraphicsBlock = ConstructGirderAreaObj(ctelem)
            For Each item As Element In colWallLB
                Dim tmpCurWallBtHei As Integer = 0
                Dim tmpCurWallTopHei As Integer = 0
                GetWallAbsoluteUDHeight(item.Document, item, tmpCurWallBtHei, tmpCurWallTopHei)
                '包含墙洞口'（相同的符号）
                Dim cb As Integer = 0
                ' The element's range is adjusted by 10 at each end before the overlap test
                ' against the wall's bottom and top heights.
                If IsCross(sillHeight + 10, ceilHeight - 10, tmpCurWallBtHei, tmpCurWallTopHei, cb) Then
                    Dim itemWallObj As GraphicsBlock = GetWallGraphy(item)
                    ' The first wall that both overlaps in height and overlaps the element's area
                    ' graphic in plan is returned.
                    If OverlayClass.IsOverGraphy1(itemWallObj, CTAreaObj) Then
                        Return item
                    End If
                End If
            Next
            Return Nothing
        End If
        Return Nothing
    End Function
End Class
