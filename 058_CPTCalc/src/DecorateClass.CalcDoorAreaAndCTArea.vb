' Computes wall-decoration quantities: areas of doors, windows and openings that cut the wall
' section, areas where slabs meet the decoration, and areas of finish surfaces on the clicked side
' of a wall. The area routines check that two height ranges overlap with BaseGraphy.IsCross,
' intersect plan graphics to get a length, and multiply that length by the overlapping height.
' CalcDoorArea and GetCTArea also build a formula string of width/1000*height/1000 terms joined by
' '+'. Both record counted element ids in a caller-supplied collection, so a later call skips
' those elements. GetCTOutWall, helped by DeleteSamePs, decides whether a finish lies on the same
' side of the wall line as the clicked point; GetCTArea and GetCTByWindow both rely on it.
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports CadLib
Imports Func
Imports GraphicsMathLib
Imports RevitLib
Imports ElevationLib
Imports CptLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns the summed width*overlap-height area of the openings in colCrossMCD that lie on this
    ''' wall and cross the section profile crossObj. doorWidth is added to, not reset, so the caller
    ''' must start it at the value it wants. Each counted opening appends one entry to doorWidths
    ''' and one to doorHeights, and seven values to doorParam. Its id also goes into
    ''' QM3DCheckIdClass.colMCD, so the same opening is not counted again on a later call.
    ''' </summary>
    Private Function CalcDoorArea(ByVal colCrossMCD As Microsoft.VisualBasic.Collection, ByVal crossObj As CadLib.GraphicsBlock,
                                  ByRef doorWidth As Double, ByVal wall As Autodesk.Revit.DB.Element, ByRef doorParam As Microsoft.VisualBasic.Collection,
                                  ByRef doorAreaFormula As String,
                                  ByRef doorWidths() As Double, ByRef doorHeights() As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass,
                                  Optional ByVal isWQM As Boolean = False) As Double
        'doorWidths是为计算企口砼使用，它代表一个门洞的全部宽度，但扣除了在墙上的门框宽度


        '=============================================    
        '参数说明：
        '  colCrossMCD墙执行截面相交的门窗洞集合
        '  crossObj墙体截面轮廓,例如一个墙为350*600，截面轮廓形状中不包含水平加强筋，横向加强筋，构造柱
        '===============================================
        doorAreaFormula = ""
        ' The formula and the result are cleared first, so an early exit returns 0 and an empty
        ' formula.
        CalcDoorArea = 0

        ' doorParam is only created when the caller passes Nothing; an existing collection keeps
        ' its entries and new ones are appended to it.
        If doorParam Is Nothing Then doorParam = New Microsoft.VisualBasic.Collection

        If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
            CalcDoorArea = 0
            Exit Function
        End If
        ' Wall.Width is in Revit's internal feet; multiplying by 304.8 gives millimetres. Half of
        ' this value is the distance limit used below to decide whether an opening belongs to this
        ' wall.
        Dim wallWidth As Double = CType(wall, Autodesk.Revit.DB.Wall).Width * 304.8
        ' The wall's own line graphic, measured against each opening's location line further down.
        Dim tempObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)

        ' The area is summed in an Integer, so each length*height product is rounded when it is
        ' added.
        Dim totalDoorArea As Integer = 0
        Dim doorHeightTemp As Integer = 0
#Region "获取墙的绝对标高"

        Dim wallMinUD As Integer = 0
        Dim wallMaxUD As Integer = 0
        ' This vertical range is read for curEle and is the range every opening is tested against.
        Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, wallMinUD, wallMaxUD)

#End Region

        For i As Integer = 1 To colCrossMCD.Count
            Dim tMCD As Autodesk.Revit.DB.Element = CType(colCrossMCD.Item(i), Autodesk.Revit.DB.Element)

            Dim mcdType As String = ""
            Dim tempHeight1 As Integer = 0
            Dim tempHeight2 As Integer = 0
            Dim tempHeight3 As Double = 0
            Dim mcdLineObj As GraphicsBlock = Nothing
            Dim CrossAreaObj As GraphicsBlock = Nothing


            ' Openings whose id string is already a key in colMCD were counted by an earlier call
            ' and are skipped.
            If QM3DCheckIdClass.colMCD.Contains(tMCD.Id.IntegerValue.ToString()) Then
                Continue For
            Else

                Dim mcdHost As Autodesk.Revit.DB.Element = Nothing

                If TypeOf tMCD Is Autodesk.Revit.DB.FamilyInstance Then
                    mcdHost = CType(tMCD, Autodesk.Revit.DB.FamilyInstance).Host
                ElseIf TypeOf tMCD Is Autodesk.Revit.DB.Opening Then
                    mcdHost = CType(tMCD, Autodesk.Revit.DB.Opening).Host
                End If

                ' A door, window or opening with no host is skipped. A wall in the collection has
                ' no host lookup and is kept. Any element of another type leaves mcdHost as
                ' Nothing and is skipped.
                If mcdHost Is Nothing AndAlso TypeOf tMCD IsNot Autodesk.Revit.DB.Wall Then
                    Continue For
                End If
            End If

#Region "计算门窗洞高度, 宽度"


            mcdType = MemoryProperDataClass.GetComponentClassName(tMCD, m_doc, "")

            Dim mcdMinUD As Integer = 0
            Dim mcdMaxUD As Integer = 0
            ' The opening's vertical extent; here the maximum is passed before the minimum, in the
            ' order IsCross expects below.
            Call MemoryProperDataClass.GetMCDRealUDHeight(m_doc, tMCD, mcdMaxUD, mcdMinUD)

            '立门窗洞高度
            tempHeight2 = 0
            Dim mcdCheckHeight1 As Integer = 0
            ' In WQM mode the opening must also overlap the vertical range of the wall argument
            ' itself, on top of the curEle range checked next.
            If isWQM = True Then
                mcdCheckHeight1 = 0
                Dim mcdCheckHeight2 As Integer = 0
                Call MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, mcdCheckHeight1, mcdCheckHeight2)
                Dim mcdCheckCross As Integer = 0
                If Not BaseGraphy.IsCross(mcdCheckHeight1, mcdCheckHeight2, mcdMaxUD, mcdMinUD, mcdCheckCross) Then Continue For
            End If
            ' tempHeight2 receives the overlapping height and is used as the opening's height in
            ' every value below.
            If BaseGraphy.IsCross(wallMinUD, wallMaxUD, mcdMaxUD, mcdMinUD, tempHeight2) Then

                tempHeight1 = 0
                ' The type parameter "门窗洞高度" is used only when it is numeric; otherwise
                ' tempHeight1 stays 0. It is stored in doorParam but does not enter the area.
                Dim strMCDHeight As String = RevitDBOClass.GetProperValue(tMCD.Document.GetElement(tMCD.GetTypeId), tMCD.Document, "门窗洞高度")
                If strMCDHeight IsNot Nothing AndAlso IsNumeric(strMCDHeight) Then
                    tempHeight1 = CType(strMCDHeight, Integer)
                End If

                '根据门窗洞类型获取图元的位置
                mcdLineObj = Nothing

                ' The location line depends on the element kind: a wall uses its own location, an
                ' Opening uses a hole location built from its real extent, and any other element
                ' uses the door/window location.
                If TypeOf tMCD Is Autodesk.Revit.DB.Wall Then
                    mcdLineObj = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, tMCD)
                ElseIf TypeOf tMCD Is Autodesk.Revit.DB.Opening Then
                    '修改开洞应该使用位置线，计算门窗洞面积的时候应该计算洞口的实际长度
                    mcdLineObj = BaseGraphy.ConstructHoleLocation(m_doc, tMCD)
                Else
                    mcdLineObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, tMCD)
                End If

                '判断墙与门窗洞是否相交
                If mcdLineObj IsNot Nothing Then
                    ' An opening whose line lies more than half a wall thickness from this wall's
                    ' line belongs to another wall. For example, a 200 mm wall rejects lines more
                    ' than 100 mm away.
                    If tempObj IsNot Nothing AndAlso GetTowObjDist(mcdLineObj, tempObj) > wallWidth / 2 Then
                        Continue For
                    End If
                    CrossAreaObj = Nothing
                    ' The part of the opening line inside the section profile; its length is the
                    ' opening width counted on this wall.
                    CrossAreaObj = LayerObjectClass.GetCrossPartObj(mcdLineObj, crossObj)

                    '判断截面轮廓与门窗洞是否相交
                    If CrossAreaObj IsNot Nothing AndAlso CrossAreaObj.CalcLen > 0 Then

                        doorWidth = doorWidth + CrossAreaObj.CalcLen()
                        totalDoorArea = totalDoorArea + CrossAreaObj.CalcLen * tempHeight2
                        '将门窗洞宽度和高度数组化
                        If doorWidths Is Nothing Then
                            ' The two arrays are always grown together; only doorWidths is tested,
                            ' so doorHeights must be Nothing exactly when doorWidths is.
                            ReDim doorWidths(0)
                            ReDim doorHeights(0)
                        Else
                            ReDim Preserve doorWidths(UBound(doorWidths) + 1)
                            ReDim Preserve doorHeights(UBound(doorHeights) + 1)
                        End If

                        doorWidths(UBound(doorWidths)) = CrossAreaObj.CalcLen()
                        doorHeights(UBound(doorHeights)) = tempHeight2


                        ' Values are converted from millimetres to metres. For example, a 900
                        ' wide, 2100 high opening adds a term built from 0.9 and 2.1, followed by
                        ' '+'.
                        doorAreaFormula = doorAreaFormula _
                            & CTDbl(CrossAreaObj.CalcLen / 1000) & "*" _
                            & CTDbl(tempHeight2 / 1000) & "+"

                        '计算出门窗宽出来的长度
                        Dim tempCalcLen As Double = tempHeight2 * 2
                        ' Length of the opening edge: the width plus both sides when the whole
                        ' line lies inside the profile, or plus one side when only part of it
                        ' does. For example, 900 wide by 2100 high gives 900+4200=5100 in full, or
                        ' 900+2100=3000 when cut.
                        If mcdLineObj.CalcLen() <> CrossAreaObj.CalcLen Then tempCalcLen = tempHeight2
                        tempHeight3 = CrossAreaObj.CalcLen() + tempCalcLen

                        ' Each counted opening adds exactly seven values in this order: wall
                        ' thickness, edge length, type height, frame amount, formwork width, frame
                        ' height, element id. Readers must step through doorParam in groups of
                        ' seven.
                        doorParam.Add(wallWidth, Nothing, Nothing, Nothing)         '墙厚
                        doorParam.Add(tempHeight3, Nothing, Nothing, Nothing)       '长
                        doorParam.Add(tempHeight1, Nothing, Nothing, Nothing)       '宽 材料表工程量统计
                        doorParam.Add(doorHeightTemp, Nothing, Nothing, Nothing)    '框工程量 材料表工程量统计

                        Dim tmepModilWidth As Double = CrossAreaObj.CalcLen()
                        ' For "壁柱" the formwork width is recorded as 0, while the area and the
                        ' width arrays still use the full crossing length.
                        If mcdType = "壁柱" Then tmepModilWidth = 0

                        doorParam.Add(tmepModilWidth, Nothing, Nothing, Nothing) '模板宽度 材料表工程量统计
                        doorParam.Add(tempHeight2, Nothing, Nothing, Nothing)       '框高度
                        doorParam.Add(tMCD.Id.IntegerValue, Nothing, Nothing, Nothing)

                        If Not QM3DCheckIdClass.colMCD.Contains(tMCD.Id.IntegerValue.ToString()) Then
                            QM3DCheckIdClass.colMCD.Add(tMCD.Id.IntegerValue, tMCD.Id.IntegerValue.ToString())
                        End If

                    End If
                End If


            End If
#End Region

        Next

        '# 门所在的墙中面积
        If doorAreaFormula.Length > 0 Then
            ' Removes the trailing '+' left by the last term.
            doorAreaFormula = doorAreaFormula.Substring(0, doorAreaFormula.Length - 1)
        Else
            doorAreaFormula = String.Empty
        End If

        CalcDoorArea = totalDoorArea
    End Function

    ''' <summary>
    ''' Turns each edge loop of the slab elem into one graphic. It returns those graphics and,
    ''' through colLdmHoleParam, one OverObjClass per graphic holding the slab's upper and lower
    ''' heights and its id. Both collections get one entry per converted loop, in the same order.
    ''' colLdmHoleParam is always replaced by a new collection, so anything the caller passed in is
    ''' dropped.
    ''' </summary>
    Public Function GetHoleObj(ByVal doc As Autodesk.Revit.DB.Document,
                                    ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                    ByVal elem As Autodesk.Revit.DB.Element, ByRef colLdmHoleParam As Microsoft.VisualBasic.Collection) As Microsoft.VisualBasic.Collection

        ''*********************************************************
        ''*
        ''* 函数功能：    构成开洞所占的图元  
        ''* 输入参数：    doc				工程数据库
        ''*               app             应用程序
        ''*               elem			板图元  
        ''*       
        ''* 输出参数：    colLdmHoleParam 开洞的参数
        ''* 返回值：      开洞所占的图元
        ''*
        ''*********************************************************


        Dim tempColCrushBoardEdge As Microsoft.VisualBasic.Collection = BoardClass.GetBoardEdgeColl(doc, app, elem)

        colLdmHoleParam = New Microsoft.VisualBasic.Collection
        Dim tempBoardMaxHeight As Double = 0
        Dim tempBoardMinHeight As Double = 0

        ' The heights are read once and shared by every edge record of this slab.
        Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem, tempBoardMaxHeight, tempBoardMinHeight)

        Dim colCrushBoardEdge2 As New Microsoft.VisualBasic.Collection

        If tempColCrushBoardEdge IsNot Nothing Then
            For Each edges In tempColCrushBoardEdge
                Dim tempBoardEdgeObj As GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(CType(edges, Microsoft.VisualBasic.Collection), tempBoardEdgeObj)
                ' Edge loops that cannot be turned into a graphic are left out of both
                ' collections.
                If tempBoardEdgeObj IsNot Nothing Then
                    colCrushBoardEdge2.Add(tempBoardEdgeObj)
                    Dim tempHoleParam As OverObjClass = New OverObjClass
                    tempHoleParam.obj = tempBoardEdgeObj
                    tempHoleParam.upHeight = tempBoardMaxHeight
                    tempHoleParam.downHeight = tempBoardMinHeight
                    tempHoleParam.id = elem.Id.IntegerValue
                    colLdmHoleParam.Add(tempHoleParam)
                End If
            Next
        End If

        GetHoleObj = colCrushBoardEdge2
    End Function

    ''' <summary>
    ''' Sums length*height over the slabs in colCrossKTB that overlap the decoration vertically. The
    ''' length is the plan intersection of each slab's bottom outline with the current decoration
    ''' graphic, and the height is the overlap between the slab's range and
    ''' lineDecoUpHeight..lineDecoDownHeight. Returns 0 for an empty collection or when nothing
    ''' crosses.
    ''' </summary>
    Private Function GetKTBoardArea(ByVal colCrossKTB As Microsoft.VisualBasic.Collection) As Double
        ''****************************************************************************
        ''函数功能：获取板墙的投影面积和形状的投影面积的相交面积和扣除公用线面积的那一面的面积
        ''格式化字符串返回
        ''函数原理介绍：使用板的底标高来计算面积
        ''****************************************************************************
        '注意wallObj为墙面积，另外floorObj是板平面的面积，所以面积与体积不相同

        GetKTBoardArea = 0               ' 计算面积是用投影面积计算的，如果与板相交的面积投影面积是0，则为0
        Dim totalArea As Double = 0

        If colCrossKTB Is Nothing OrElse colCrossKTB.Count = 0 Then
            GetKTBoardArea = 0
            Exit Function
        End If

        Dim tempHeight1 As Integer = 0
        Dim tempHeight2 As Integer = 0

        tempHeight1 = lineDecoUpHeight
        tempHeight2 = lineDecoDownHeight

        For Each kt As Autodesk.Revit.DB.Element In colCrossKTB
            Dim minUD As Integer = 0
            Dim maxUD As Integer = 0
            Dim crossHeight As Integer = 0
            Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, kt, minUD, maxUD)
            If BaseGraphy.IsCross(tempHeight1, tempHeight2, minUD, maxUD, crossHeight) Then
                ' A slab with no bottom outline adds nothing.
                Dim topObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(kt)
                If topObj Is Nothing Then Continue For
                Dim ktObjArr As GraphicsBlock() = Nothing
                '获取板跟墙的相交部分
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, Me.CurGraphy, topObj, ktObjArr)                      ' 获取板跟实际墙相交部分长度

                If ktObjArr IsNot Nothing Then
                    For Each obj In ktObjArr
                        totalArea = totalArea + obj.CalcLen * crossHeight   '板厚度乘以墙相交的位置
                    Next
                End If
            End If
        Next

        GetKTBoardArea = totalArea

    End Function

    ''' <summary>
    ''' 计算饰面
    ''' </summary>
    ''' <param name="colCrossCT"></param>            '与装饰面相交的  地面  顶面
    ''' <param name="wallElem"></param>            
    ''' <param name="crossObj"></param>
    ''' <param name="CTArea"></param>
    ''' <param name="CTFormula"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <remarks></remarks>
    Private Sub GetCTArea(ByVal colCrossCT As Microsoft.VisualBasic.Collection, ByVal wallElem As Autodesk.Revit.DB.Element,
                          ByVal crossObj As CadLib.GraphicsBlock, ByRef CTArea As Double,
                          ByRef CTFormula As String, ByRef col3DCheckId As Microsoft.VisualBasic.Collection)


        ' Adds up the finish areas of colCrossCT on the clicked side of the wall. For each finish,
        ' the section profile crossObj is intersected with the finish's area graphic, and the
        ' total length is multiplied by the vertical overlap with the decoration range. CTArea and
        ' CTFormula start from zero. They stay 0 and empty when the wall has no midline graphic or
        ' there are no finishes.
        CTFormula = ""
        CTArea = 0
        Dim wallObj As GraphicsBlock = Nothing
        wallObj = GetWallMidlineObj(wallElem)

        If wallObj IsNot Nothing Then
            Dim centerPt1, centerPt2 As New PointDouble
            wallObj.GetBegEndPoint(centerPt1, centerPt2)

            '针对点击的和墙中心线判断与点击平行的问题

            Dim curPt1, curPt2 As New PointDouble

            ' The start point of the clicked decoration line is the reference for which side of
            ' the wall counts.
            Me.CurGraphy.GetBegEndPoint(curPt1, curPt2)

            If colCrossCT Is Nothing OrElse colCrossCT.Count = 0 Then Return
            Dim tempHeight1 As Integer = 0
            Dim tempHeight2 As Integer = 0
            tempHeight1 = lineDecoUpHeight
            tempHeight2 = lineDecoDownHeight
            Dim judge As New Judgement()

            For Each ct As Autodesk.Revit.DB.Element In colCrossCT
                ' Finishes already in col3DCheckId were counted earlier; each counted finish is
                ' added at the end, so it is counted only once across calls.
                If col3DCheckId.Contains(ct.Id.IntegerValue.ToString()) Then Continue For
                Dim minUD As Integer = 0
                Dim maxUD As Integer = 0
                Dim crossHeight As Integer = 0
                Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ct, maxUD, minUD)

                If BaseGraphy.IsCross(tempHeight1, tempHeight2, minUD, maxUD, crossHeight) Then
                    ''墙饰面主要显示内侧
                    ''1.在墙内的抓主的然后和装饰面相交的与墙中心线的投影线，然后以此为准，构建如下的线，相反的一面不予处理
                    ''              *----------*
                    ''  * -------- * ---- *
                    ''              *_________*

                    '通过内墙面获取外墙面相交的饰面
                    Dim ctObj As CadLib.GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ct, ctObj)

                    If ctObj Is Nothing Then Continue For

                    Dim realPt() As CadLib.PointDouble = Nothing

                    ' Only finishes that lie beyond the clicked point, on the same side of the
                    ' wall midline as that point, are counted. realPt is declared inside the loop,
                    ' so each finish starts with an empty array.
                    If Not GetCTOutWall(ct, ctObj, centerPt1, centerPt2, curPt1, realPt) Then Continue For

                    Dim totalLen As Double = 0

                    Dim ctObjArr() As CadLib.GraphicsBlock = Nothing
                    ' ctObjArr receives the parts of the section profile that fall inside the
                    ' finish graphic.
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossObj, ctObj, ctObjArr)

                    If ctObjArr Is Nothing Then Continue For

                    totalLen = 0
                    For Each obj In ctObjArr
                        totalLen = totalLen + obj.CalcLen
                    Next

                    ' A finish that touches the profile only at zero total length adds no term.
                    If totalLen <= 0 Then Continue For

                    ' For example, pieces totalling 3000 with a 2800 overlap add 8,400,000 to
                    ' CTArea and a term built from 3 and 2.8 to the formula.
                    CTArea = CTArea + totalLen * crossHeight

                    CTFormula = CTFormula _
                        & CTDbl(totalLen / 1000) & "*" _
                        & CTDbl(crossHeight / 1000) & "+"

                    If Not col3DCheckId.Contains(ct.Id.IntegerValue.ToString()) Then
                        col3DCheckId.Add(ct.Id.IntegerValue, ct.Id.IntegerValue.ToString())
                    End If
                End If
                
            Next

            '# 共同墙的面积
            If CTFormula.Length > 0 Then
                CTFormula = CTFormula.Substring(0, CTFormula.Length - 1)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Returns True only when the finish's area graphic has exactly two outline vertices on the
    ''' same side of the wall line as curGraphyPt and farther from that line than the point is. The
    ''' finish's location line is first moved by its perpendicular distance from the wall line, with
    ''' wallBPT as the reference point, and must pass IsLineCantionLine against the wall line. The
    ''' qualifying vertices are returned in realPt, which is appended to when it already holds
    ''' points.
    ''' </summary>
    Private Function GetCTOutWall(ByVal ctElem As Autodesk.Revit.DB.Element, ByVal CTObj As GraphicsBlock,
                                  ByVal wallBPT As PointDouble, ByVal wallEPT As PointDouble,
                                  ByVal curGraphyPt As PointDouble, ByRef realPt() As PointDouble) As Boolean

        Dim CTPt1 As New PointDouble, CTPt2 As New PointDouble

        Dim CTLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ctElem)

        ' A finish without a location line cannot be placed against the wall.
        If CTLineObj Is Nothing Then Return False
        Dim CTLinePt1 As New PointDouble, CTLinePt2 As New PointDouble
        CTLineObj.GetBegEndPoint(CTLinePt1, CTLinePt2)
        '获取线的位置
        Dim dist As Double = GraphicsMathLib.ComponentMath.CalcDistance(GraphicsMathLib.ComponentMath.NormalLineInterSect(CTLinePt1, wallBPT, wallEPT), CTLinePt1)
        Dim CTMoveObj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(CTLineObj, dist, wallBPT)

        If CTMoveObj Is Nothing Then Return False

        CTMoveObj.GetBegEndPoint(CTPt1, CTPt2)

        '判断同向
        If Not GraphicsMathLib.ComponentMath.IsLineCantionLine(wallBPT, wallEPT, CTPt1, CTPt2, False) Then Return False

        Dim ctObjPs() As PointDouble = Nothing
        ' Vertices are gathered only from the polylines inside a UnionBlock. For any other graphic
        ' ctObjPs stays Nothing, so the result depends only on what realPt already held.
        If TypeOf CTObj Is CadLib.UnionBlock Then
            Dim gObj As GraphicsBlock = Nothing
            Dim gps() As PointDouble = Nothing
            For i As Integer = 1 To CType(CTObj, CadLib.UnionBlock).data.Count
                gObj = CType(CType(CTObj, CadLib.UnionBlock).data(i), CadLib.GraphicsBlock)
                If Not TypeOf gObj Is CadLib.PolyLineBlock Then Continue For
                For j As Integer = 0 To CType(gObj, CadLib.PolyLineBlock).ps.Length - 1
                    If gps Is Nothing Then
                        ReDim gps(0)
                    Else
                        ReDim Preserve gps(gps.Length)
                    End If
                    gps(gps.Length - 1) = CType(gObj, CadLib.PolyLineBlock).ps(j)
                Next
            Next

            If Not gps Is Nothing Then
                ' Duplicate vertices, and vertices that match the moved line's end points, are
                ' removed before the side test.
                DeleteSamePs(gps, CTPt1, CTPt2, ctObjPs)
            End If

        End If

        ' The foot of the perpendicular from the reference point to the wall line gives a
        ' direction (side) and a distance for comparison.
        Dim wallCenter As PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(curGraphyPt, wallBPT, wallEPT)
        Dim angle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(curGraphyPt, wallCenter)
        Dim curDist As Integer = GraphicsMathLib.ComponentMath.CalcDistance(curGraphyPt, wallCenter)


        Dim tempCenter As New PointDouble, tempAngle As Double = 0.0

        If ctObjPs IsNot Nothing Then
            For i As Integer = 0 To ctObjPs.Length - 1
                tempCenter = GraphicsMathLib.ComponentMath.NormalLineInterSect(ctObjPs(i), wallBPT, wallEPT)
                tempAngle = GraphicsMathLib.ComponentMath.GetLineAngle(ctObjPs(i), tempCenter)
                ' A vertex qualifies when its perpendicular direction to the wall matches the
                ' reference point's and it lies farther from the wall, with both distances
                ' compared as integers.
                If GraphicsMathLib.ComponentMath.IsSameAngle1(angle, tempAngle) AndAlso CInt(GraphicsMathLib.ComponentMath.CalcDistance(ctObjPs(i), tempCenter)) > curDist Then
                    If realPt Is Nothing Then
                        ReDim realPt(0)
                    Else
                        ReDim Preserve realPt(UBound(realPt) + 1)
                    End If
                    realPt(UBound(realPt)) = ctObjPs(i)
                End If
            Next
        End If

        ' Any count other than two, including none, means the finish is not taken as lying on this
        ' side.
        If realPt Is Nothing OrElse realPt.Length <> 2 Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Builds newPs from ps without repeats. ps(0) is always kept. Each later point is kept only if
    ''' no earlier point in ps is the same and it matches neither midLinePt1 nor midLinePt2. ps must
    ''' hold at least one point. The check compares every pair, so its cost grows with the square of
    ''' the point count.
    ''' </summary>
    Private Sub DeleteSamePs(ByVal ps() As PointDouble, ByVal midLinePt1 As PointDouble, ByVal midLinePt2 As PointDouble, ByRef newPs() As PointDouble)

        '将中心线先放进去
        ReDim newPs(0)
        newPs(0) = ps(0)

        Dim ifFind As Boolean = False
        For i As Integer = 1 To ps.Length - 1
            ifFind = False
            For j As Integer = 0 To i - 1
                If ComponentMath.IsSamePoint(ps(i), ps(j)) Then
                    ifFind = True
                    Exit For
                End If
            Next

            If Not ifFind Then
                If Not ComponentMath.IsSamePoint(ps(i), midLinePt1) AndAlso Not ComponentMath.IsSamePoint(ps(i), midLinePt2) Then
                    ReDim Preserve newPs(newPs.Length)
                    newPs(newPs.Length - 1) = ps(i)

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns the side test for the first finish in the class collection colCT whose height value
    ''' is within 10 of the window's and whose area graphic crosses the window's location line. It
    ''' returns False if no finish matches, or if that finish has no attached wall or beam. Finishes
    ''' after the first matching one are not examined.
    ''' </summary>
    Private Function GetCTByWindow(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal window As Autodesk.Revit.DB.Element) As Boolean
        If colCT Is Nothing OrElse colCT.Count = 0 Then Return False

        Dim windowMaxUD As Double = 0, windowMinUD As Double = 0
        Call MemoryProperDataClass.GetMCDRealUDHeight(doc, window, windowMinUD, windowMaxUD)

        Dim tempMax As Double = 0, tempMin As Double = 0
        For Each ct As Autodesk.Revit.DB.Element In colCT
            tempMax = 0 : tempMin = 0
            Call MemoryProperDataClass.GetQFAbsoluteUDHeight(doc, m_app, ct, tempMin, tempMax)
            ' The 10-unit tolerance lets near-equal levels match even when the values differ
            ' slightly.
            If Math.Abs(windowMaxUD - tempMax) < 10 Then
                Dim windowObj As GraphicsBlock = BaseGraphy.ConstructDoorWindowLocation(doc, window)
                If windowObj IsNot Nothing Then

                    Dim ctObj As GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(doc, app, ct, ctObj)

                    If GraphyMath.GetLineAreaCrossLen(windowObj, ctObj) > 0 Then
                        Dim wallCenter As New PointDouble(), wallPt2 As New PointDouble
                        ' The start point of the current decoration line is the reference point
                        ' for the side test.
                        Me.CurGraphy.GetBegEndPoint(wallCenter, wallPt2)

                        Dim attachWall As Autodesk.Revit.DB.Element = GetCTAttachWall(ct)

                        If attachWall Is Nothing Then Return False

                        Dim wallLineObj As GraphicsBlock = Nothing
                        BaseGraphy.GetLocationGraphy(doc, app, attachWall, wallLineObj)

                        Dim wll1 As New PointDouble, wll2 As New PointDouble

                        wallLineObj.GetBegEndPoint(wll1, wll2)

                        ' The side is judged against the line of the element the finish is
                        ' attached to, not the wall being decorated.
                        If GetCTOutWall(ct, ctObj, wll1, wll2, wallCenter, Nothing) Then
                            Return True
                        Else
                            Return False
                        End If

                    End If

                End If
            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns the first element in the class collection colWallLB whose vertical range overlaps
    ''' the finish's range and whose graphic overlaps the finish's rectangle. Walls and beams are
    ''' treated the same. Returns Nothing when the collection is empty or no element matches.
    ''' </summary>
    Private Function GetCTAttachWall(ByVal ctelem As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.Element

        If colWallLB Is Nothing OrElse colWallLB.Count = 0 Then Return Nothing

        If colWallLB IsNot Nothing AndAlso colWallLB.Count > 0 Then
            Dim maxHeight As Integer = 0, minHeight As Integer = 0
            Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ctelem, minHeight, maxHeight)


            Dim ctObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(ctelem)
            '首先获取ctElem附着哪个存在的梁或者墙（只需一根）
            '以ctElem的矩形边线为准，如果位置线在边线内部，那么可以认为该ctElem是附着在这根梁或墙中(梁也可以作为墙的位置线，所以不在遍历的过程中过滤TypeOf Wall)

            For Each wallLB As Autodesk.Revit.DB.Element In colWallLB
                Dim wallMax As Integer = 0, wallMin As Integer = 0
                Call MemoryProperDataClass.GetWallAbsoluteUDHeight(wallLB.Document, wallLB, wallMin, wallMax)
                Dim crossHeight As Integer = 0
                ' The finish's range is widened by 10 at both ends, so an element that only meets
                ' the finish's top or bottom still counts as overlapping.
                If BaseGraphy.IsCross(maxHeight + 10, minHeight - 10, wallMin, wallMax, crossHeight) AndAlso OverlayClass.IsOverGraphy1(GetWallGraphy(wallLB), ctObj) Then
                    Return wallLB
                End If
            Next

            Return Nothing
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Shifts an opening's edge line onto the line of elm by the distance from the element's start
    ''' point to the opening line, with wallPt1 as the reference point. The original line is
    ''' returned when the two lines are already less than 1 apart, or when that distance is not
    ''' positive.
    ''' </summary>
    Private Function MoveMCDEdgeToMid1(ByVal doc As Autodesk.Revit.DB.Document, ByVal app As Autodesk.Revit.ApplicationServices.Application,
                                   ByVal elm As Autodesk.Revit.DB.Element, ByVal mcdLineObj As GraphicsBlock) As GraphicsBlock

        '门窗洞边线向中心线移动
        Dim mcdPt1 As New PointDouble, mcdPt2 As New PointDouble

        mcdLineObj.GetBegEndPoint(mcdPt1, mcdPt2)

        Dim wallObj As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elm)

        Dim wallPt1 As New PointDouble, wallPt2 As New PointDouble

        wallObj.GetBegEndPoint(wallPt1, wallPt2)

        ' The perpendicular distance from the element's start point to the opening line is how far
        ' the line is moved.
        Dim moveDist As Double = ComponentMath.GetPtToLine(mcdPt1, mcdPt2, wallPt1)

        If Math.Abs(GetTwoObjDist(mcdLineObj, wallObj)) < 1 Then
            Return mcdLineObj
        ElseIf moveDist <= 0 Then
            Return mcdLineObj
        Else
            '返回移至中心线的门窗洞
            Return LayerObjectClass.GetMoveObj(mcdLineObj, moveDist, wallPt1)
        End If


    End Function

End Class
