' Works out how much of a wall's two faces is covered by poles, square-transition poles,
' positioning walls and positioning boards, and also finds where two line or arc graphics cross.
' GetWallSubArea1 takes the wall's two side lines and tests each intersecting element's height
' range with IsCross. It clips the element's plan outline against each side line through
' OverlayClass.GetOverObj1Graphy and gathers the pieces as OverObjClass records carrying heights,
' element id and a priority. The records are grouped by OrderAreaGraphysByElevation1 and
' de-duplicated by GetOrderObjParamWithoutRepeat1. Each piece's length times its height overlap
' with the wall is then summed into one of four totals on a TWallModuleInfo. The work reads the
' class fields curEle, upheight, downHeight, CadObj, CurGraphy, m_doc and m_app, and writes ids
' into the caller's col3DCheckId collection.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Architecture
Imports CptLib
Imports GraphicsMathLib
Imports CadLib
Imports ElevationLib

Imports System.Math

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ' ----------------求两个图元可能的交点(【交点可能不存在】
    Private Sub GetTowObjIntersectPt(obj1 As GraphicsBlock, obj2 As GraphicsBlock, ByRef rePt() As PointDouble)
        ' Any block that is not a PolyLineBlock is cast to ArcBlock, so only lines and arcs are
        ' handled; another type throws InvalidCastException at the CType. Arc results are appended
        ' to rePt, so pass rePt as Nothing to get just this pair's points.
        If TypeOf obj1 Is PolyLineBlock Then ' ---如果是直线
            If TypeOf obj2 Is PolyLineBlock Then ' ---直线和直线的情况
                Dim p1s = New PointDouble
                Dim p1e = New PointDouble
                Call obj1.GetBegEndPoint(p1s, p1e)

                Dim p2s = New PointDouble
                Dim p2e = New PointDouble
                Call obj2.GetBegEndPoint(p2s, p2e)

                ' The helper's result is first checked with IsPtDblNothing for "no intersection",
                ' then IsLineLineBreak confirms the point lies on both segments before it is kept.
                Dim midPt = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(p1s, p1e, p2s, p2e)
                If Not ComponentMath.IsPtDblNothing(midPt) Then ' ---如果交点存在
                    If GraphicsMathLib.ComponentMath.IsLineLineBreak(p1s, p1e, p2s, p2e, midPt) Then
                        ' ReDim without Preserve replaces anything already in rePt with this
                        ' single point, whereas the arc branches append.
                        ReDim rePt(0)
                        rePt(0) = midPt ' ---交点
                    End If
                End If
            Else ' ------------------------------------直线和圆弧的情况------------------------------------------------------
                Dim p1s = New PointDouble
                Dim p1e = New PointDouble
                Call obj1.GetBegEndPoint(p1s, p1e)

                ' The arc's centre and radius are derived from its DblMbr rectangle by the library
                ' helpers, not read from the ArcBlock.
                Dim CenterArc = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
                Dim RadiusArc = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                Dim StartAngArc As Double
                Dim EndAngArc As Double
                ' Angles are reflected and swapped, so an arc stored as 30° to 90° is tested as
                ' 270° to 330°; start stays below end after the direction is mirrored.
                StartAngArc = 360 - CType(obj2, ArcBlock).EndAng
                EndAngArc = 360 - CType(obj2, ArcBlock).StartAng
                Dim rePt1() As PointDouble = Nothing
                GraphicsMathLib.ComponentMath.GetArcLineIntersectPt(p1s, p1e, CenterArc, RadiusArc, StartAngArc, EndAngArc, rePt1)
                If Not rePt1 Is Nothing Then
                    ' Candidates are used only when the helper returns at least two points; a
                    ' single returned point adds nothing.
                    If rePt1.Length >= 2 Then
                        For i = 0 To rePt1.Length - 1
                            ' A candidate is kept only if it lies within the arc's converted
                            ' angular span and between the segment's end points.
                            If GraphicsMathLib.ComponentMath.IsBreakArc(CenterArc, RadiusArc, StartAngArc, EndAngArc, rePt1(i)) _
                                    AndAlso GraphicsMathLib.ComponentMath.IsBreakLine(p1s, p1e, rePt1(i)) Then
                                If rePt Is Nothing Then
                                    ReDim rePt(0)
                                Else
                                    ' ReDim Preserve grows the array by one and keeps earlier
                                    ' points, so points accumulate in the order the helper
                                    ' returned them.
                                    ReDim Preserve rePt(UBound(rePt) + 1)
                                End If
                                rePt(UBound(rePt)) = rePt1(i)
                            End If
                        Next
                    End If
                End If
            End If
        ElseIf TypeOf obj2 Is PolyLineBlock Then
            ' Same steps as the line-arc branch with the roles swapped: obj2 is the line and obj1
            ' the arc.
            Dim p1s = New PointDouble
            Dim p1e = New PointDouble
            Call obj2.GetBegEndPoint(p1s, p1e)

            Dim CenterArc = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
            Dim RadiusArc = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj1.DblMbr)
            Dim StartAngArc As Double
            Dim EndAngArc As Double
            StartAngArc = 360 - CType(obj1, ArcBlock).EndAng
            EndAngArc = 360 - CType(obj1, ArcBlock).StartAng
            Dim rePt1() As PointDouble = Nothing
            GraphicsMathLib.ComponentMath.GetArcLineIntersectPt(p1s, p1e, CenterArc, RadiusArc, StartAngArc, EndAngArc, rePt1)
            If Not rePt1 Is Nothing Then
                If rePt1.Length >= 2 Then
                    For i = 0 To rePt1.Length - 1
                        If GraphicsMathLib.ComponentMath.IsBreakArc(CenterArc, RadiusArc, StartAngArc, EndAngArc, rePt1(i)) _
                                AndAlso GraphicsMathLib.ComponentMath.IsBreakLine(p1s, p1e, rePt1(i)) Then
                            If rePt Is Nothing Then
                                ReDim rePt(0)
                            Else
                                ReDim Preserve rePt(UBound(rePt) + 1)
                            End If
                            rePt(UBound(rePt)) = rePt1(i)
                        End If
                    Next
                End If
            End If
        Else
            ' Both objects are arcs here. Their full circles are intersected first, using the same
            ' 360-minus angle conversion for each arc's span.
            Dim C1 = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
            Dim R1 = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj1.DblMbr)
            Dim StartAng1 = 360 - CType(obj1, ArcBlock).EndAng
            Dim EndAng1 = 360 - CType(obj1, ArcBlock).StartAng

            Dim C2 = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(obj2.DblMbr)
            Dim R2 = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj2.DblMbr)
            Dim StartAng2 = 360 - CType(obj2, ArcBlock).EndAng
            Dim EndAng2 = 360 - CType(obj2, ArcBlock).StartAng
            Dim Pts2() As PointDouble = Nothing

            Call GraphicsMathLib.ComponentMath.GetTowArcIntersectPt(C1, R1, C2, R2, Pts2)

            ' As in the line-arc case, fewer than two circle intersections yields no points; each
            ' point must then lie on both arcs' spans.
            If Not Pts2 Is Nothing AndAlso Pts2.Length >= 2 Then ' ---如果圆弧的交点存在
                For i = 0 To Pts2.Length - 1
                    If ComponentMath.IsBreakArc(C1, R1, StartAng1, EndAng1, Pts2(i)) _
                        AndAlso ComponentMath.IsBreakArc(C2, R2, StartAng2, EndAng2, Pts2(i)) Then ' ---交点在两圆弧上
                        If rePt Is Nothing Then
                            ReDim rePt(0)
                        Else
                            ReDim Preserve rePt(UBound(rePt) + 1)
                        End If
                        rePt(UBound(rePt)) = Pts2(i)
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a new TWallModuleInfo whose four totals are only ever increased. col3DCheckId must
    ''' already exist, because Contains is called on it directly.
    ''' </summary>
    Private Function GetWallSubArea1(ByVal elem As Element, ByVal wallInterElem As TWallInterElem, ByRef col3DCheckId As Collection) As TWallModuleInfo
        Dim reWallModuleInfo As New TWallModuleInfo
        ' -----获取墙的两条边线
        Dim grops() As GraphicsBlock = GetWallSideParallelMidLine(curEle, False)
        ' The side-line helper must return at least two blocks. Indexes 0 and 1 serve as the two
        ' faces, and every intersecting outline is clipped against both; these side lines come
        ' from curEle, not from elem.
        Dim grop1 As GraphicsBlock = grops(0)
        Dim grop2 As GraphicsBlock = grops(1)

        Dim wallBottomHeight As Double = 0
        Dim wallTopHeight As Double = 0
        ' These two values drive the board height test and the final overlap heights. The pole and
        ' wall tests above them compare against the class fields upheight and downHeight instead.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, wallBottomHeight, wallTopHeight) ' ---墙的底高和顶高

        ' col receives one OverObjClass per clipped piece from every source, so one element can
        ' contribute several records: one per piece and per face.
        Dim col As New Collection
        If Not wallInterElem.colInterPole Is Nothing Then
            For Each ElePole As Element In wallInterElem.colInterPole
                Dim poleUpHeight As Integer = 0
                Dim poleDownHeight As Integer = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, ElePole, poleUpHeight, poleDownHeight)

                Dim angResult As Integer = 0
                ' IsCross checks whether the pole's vertical range overlaps the range held in the
                ' class fields; the overlap written to angResult is not used here.
                If IsCross(upheight, downHeight, poleUpHeight, poleDownHeight, angResult) Then ' ---如果高度相交
                    Dim areaObj As GraphicsBlock = Nothing
                    ' A pole for which no plan outline can be built is skipped entirely.
                    If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, ElePole, areaObj) AndAlso Not areaObj Is Nothing Then ' ---生成立管中相交部分的多边形
                        Dim reAreaObjs() As GraphicsBlock = Nothing
                        ' Each part of the pole outline that overlaps face grop1 becomes a record
                        ' with priority 1 and the pole's element id.
                        Call OverlayClass.GetOverObj1Graphy(CadObj, grop1, areaObj, reAreaObjs)
                        If Not reAreaObjs Is Nothing Then
                            For Each Obj As GraphicsBlock In reAreaObjs
                                Dim overObjPalaClass As New OverObjClass
                                overObjPalaClass.obj = Obj
                                overObjPalaClass.upHeight = poleUpHeight
                                overObjPalaClass.downHeight = poleDownHeight
                                overObjPalaClass.id = ElePole.Id.IntegerValue
                                overObjPalaClass.priority = 1
                                col.Add(overObjPalaClass)
                            Next
                        End If

                        ' The same outline is clipped again against the second face, so a pole
                        ' touching both faces yields records for each.
                        Call OverlayClass.GetOverObj1Graphy(CadObj, grop2, areaObj, reAreaObjs)
                        If Not reAreaObjs Is Nothing Then
                            For Each Obj As GraphicsBlock In reAreaObjs
                                Dim overObjPalaClass As New OverObjClass
                                overObjPalaClass.obj = Obj
                                overObjPalaClass.upHeight = poleUpHeight
                                overObjPalaClass.downHeight = poleDownHeight
                                overObjPalaClass.id = ElePole.Id.IntegerValue
                                overObjPalaClass.priority = 1
                                col.Add(overObjPalaClass)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' These poles arrive as PoleInfo with heights, id and outline already filled, so no
        ' document lookup is made. Their records get priority 2, which the final loop uses when
        ' the class name matches none of the named categories.
        If Not wallInterElem.listInterRFQPole Is Nothing Then
            For Each elepole As PoleInfo In wallInterElem.listInterRFQPole ' ---------------遍历方变图元
                Dim angResult As Integer = 0
                If IsCross(upheight, downHeight, elepole.upHeight, elepole.downHeight, angResult) Then ' ---如果高度相交
                    Dim reAreaObjs() As GraphicsBlock = Nothing

                    Call OverlayClass.GetOverObj1Graphy(CadObj, grop1, elepole.AreaObj, reAreaObjs)
                    If Not reAreaObjs Is Nothing Then
                        For Each Obj As GraphicsBlock In reAreaObjs
                            Dim overObjPalaClass As New OverObjClass
                            overObjPalaClass.obj = Obj
                            overObjPalaClass.upHeight = elepole.upHeight
                            overObjPalaClass.downHeight = elepole.downHeight
                            overObjPalaClass.id = elepole.id
                            overObjPalaClass.priority = 2 '方变的优先级为2
                            col.Add(overObjPalaClass)
                        Next
                    End If

                    Call OverlayClass.GetOverObj1Graphy(CadObj, grop2, elepole.AreaObj, reAreaObjs)
                    If Not reAreaObjs Is Nothing Then
                        For Each Obj As GraphicsBlock In reAreaObjs
                            Dim overObjPalaClass As New OverObjClass
                            overObjPalaClass.obj = Obj
                            overObjPalaClass.upHeight = elepole.upHeight
                            overObjPalaClass.downHeight = elepole.downHeight
                            overObjPalaClass.id = elepole.id
                            overObjPalaClass.priority = 2
                            col.Add(overObjPalaClass)
                        Next
                    End If
                End If
            Next
        End If
        ' -------定位墙
        If Not wallInterElem.colInterTWall1 Is Nothing AndAlso wallInterElem.colInterTWall1.Count > 0 Then
            ' Positioning walls use their own outline from BaseGraphy.GetWallGraphy and get
            ' priority 1, like poles.
            For Each Elewall As Element In wallInterElem.colInterTWall1
                Dim wallColUpHeight As Integer = 0 ' ----相交定位墙的上高
                Dim wallColDownHeight As Integer = 0 ' ---相交定位墙的下高
                ' GetWallAbsoluteUDHeight fills (upHeight, downHeight), so despite their
                ' names wallColDownHeight receives the top and wallColUpHeight the bottom.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, Elewall, wallColDownHeight, wallColUpHeight)

                Dim angResult As Integer = 0
                If IsCross(upheight, downHeight, wallColDownHeight, wallColUpHeight, angResult) Then ' ---如果高度相交
                    Dim areaObj1 As GraphicsBlock = BaseGraphy.GetWallGraphy(Elewall)
                    If Not areaObj1 Is Nothing Then
                        Dim reAreaObjs() As GraphicsBlock = Nothing

                        Call OverlayClass.GetOverObj1Graphy(CadObj, grop1, areaObj1, reAreaObjs)
                        If Not reAreaObjs Is Nothing Then
                            For Each Obj As GraphicsBlock In reAreaObjs
                                Dim overObjPalaClass As New OverObjClass
                                overObjPalaClass.obj = Obj
                                overObjPalaClass.upHeight = wallColDownHeight
                                overObjPalaClass.downHeight = wallColUpHeight
                                overObjPalaClass.id = Elewall.Id.IntegerValue
                                overObjPalaClass.priority = 1
                                col.Add(overObjPalaClass)
                            Next
                        End If

                        Call OverlayClass.GetOverObj1Graphy(CadObj, grop2, areaObj1, reAreaObjs)
                        If Not reAreaObjs Is Nothing Then
                            For Each Obj As GraphicsBlock In reAreaObjs
                                Dim overObjPalaClass As New OverObjClass
                                overObjPalaClass.obj = Obj
                                overObjPalaClass.upHeight = wallColDownHeight
                                overObjPalaClass.downHeight = wallColUpHeight
                                overObjPalaClass.id = Elewall.Id.IntegerValue
                                overObjPalaClass.priority = 1
                                col.Add(overObjPalaClass)
                            Next
                        End If
                    End If
                End If

            Next
        End If

        ' ----------定位板
        If Not wallInterElem.colInterBoard Is Nothing AndAlso wallInterElem.colInterBoard.Count > 0 Then
            ' Boards are height-tested against wallBottomHeight and wallTopHeight, not the class
            ' fields, and their records get priority 4.
            For Each eleBoard As Element In wallInterElem.colInterBoard '---遍历定位板
                ' boardXs stays 1 for family instances, so they always take the stored
                ' absolute-height path; other boards get the factor from BoardClass.GetBoardXS.
                Dim boardXs As Double = 1
                If Not TypeOf eleBoard Is FamilyInstance Then
                    boardXs = BoardClass.GetBoardXS(eleBoard.Document, m_app, eleBoard, False) ' ---定位板填充使用的是实心填充,
                End If

                Dim boardUpHeight As Integer = 0
                Dim boardDownHeight As Integer = 0
                ' A factor within 0.0001 of 1 uses stored absolute heights. Any other factor
                ' derives the range from the board's bounding box in its owner view, converted
                ' from Revit's internal feet to millimetres by 304.8.
                If Abs(boardXs - 1) < 0.0001 Then
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, eleBoard, boardUpHeight, boardDownHeight) ' ----需要外部有所设置的，否则绝对高度都为0,将导致获取不到数据
                Else ' ---如果是空心填充(柱子，立管)
                    Dim plyOfBoard As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, eleBoard) ' ---板的ply开头的参数值，如果得不到则为0
                    Dim boardheigthData = eleBoard.BoundingBox(m_doc.GetElement(eleBoard.OwnerViewId))
                    Dim BoardMaxZ = boardheigthData.Max.Z * 304.8
                    Dim BoardMinZ = boardheigthData.Min.Z * 304.8

                    ' With no ply value the whole box height is used. With one, a band of that
                    ' thickness is centred on the box's mid-height: MaxZ 3000, MinZ 0 and ply 200
                    ' give up 1600 and down 1400. The results are rounded into the Integer
                    ' variables.
                    If plyOfBoard = 0 Then ' ----如果没有ply开头的参数值
                        boardUpHeight = BoardMaxZ
                        boardDownHeight = BoardMinZ
                    Else ' ----有ply开头的参数值
                        boardUpHeight = (BoardMaxZ + BoardMinZ + plyOfBoard) / 2
                        boardDownHeight = (BoardMaxZ + BoardMinZ - plyOfBoard) / 2
                    End If
                End If

                Dim angResult As Integer = 0
                If IsCross(CInt(wallBottomHeight), CInt(wallTopHeight), boardUpHeight, boardDownHeight, angResult) Then ' ---如果板的高度位置在相应的位置
                    ' The board's outline is its bottom area; if none can be built, the board adds
                    ' nothing.
                    Dim areaObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(eleBoard)
                    If Not areaObj Is Nothing Then
                        Dim resultareaObj() As GraphicsBlock = Nothing

                        Call OverlayClass.GetOverObj1Graphy(CadObj, grop1, areaObj, resultareaObj)
                        If Not resultareaObj Is Nothing Then
                            For Each obj As GraphicsBlock In resultareaObj
                                Dim overObjPalaCalss As New OverObjClass
                                overObjPalaCalss.obj = obj
                                overObjPalaCalss.upHeight = boardUpHeight
                                overObjPalaCalss.downHeight = boardDownHeight
                                overObjPalaCalss.id = eleBoard.Id.IntegerValue
                                overObjPalaCalss.priority = 4 '板的优先度为4
                                col.Add(overObjPalaCalss)
                            Next
                        End If

                        Call OverlayClass.GetOverObj1Graphy(CadObj, grop2, areaObj, resultareaObj)
                        If Not resultareaObj Is Nothing Then
                            For Each obj As GraphicsBlock In resultareaObj
                                Dim overObjPalaCalss As New OverObjClass
                                overObjPalaCalss.obj = obj
                                overObjPalaCalss.upHeight = boardUpHeight
                                overObjPalaCalss.downHeight = boardDownHeight
                                overObjPalaCalss.id = eleBoard.Id.IntegerValue
                                overObjPalaCalss.priority = 4 '板的优先度为4
                                col.Add(overObjPalaCalss)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' ------------------------------------------对相交的图元进行循环统计------------------------------------

        ' ------根据原地高价对集合进行排序
        Dim colOrder As Collection = OrderAreaGraphysByElevation1(col)
        ' OrderAreaGraphysByElevation1 returns a collection of collections, and each inner group
        ' is de-duplicated and summed on its own.
        If Not colOrder Is Nothing Then ' ---如果相交物存在
            For Each col1 As Collection In colOrder ' -----遍历不同的图元类型
                If col1.Count <> 0 Then
                    Dim reParam As Collection = Nothing
                    ' GetOrderObjParamWithoutRepeat1 removes repeated records within the group,
                    ' working against the class field CurGraphy. Only its output is summed.
                    Call GetOrderObjParamWithoutRepeat1(CurGraphy, col1, reParam) ' ---将集合去重
                    If Not reParam Is Nothing AndAlso reParam.Count > 0 Then ' ---如果所有相交要素暂长度都不为0
                        ' --------开始进行统计
                        For Each onePar As OverObjClass In reParam ' ------一个个图元创建计算的实体  ---计算一个相交物
                            ' ------先获取这个图元的族名和类型名
                            If onePar.id <> 0 Then
                                ' The category is the element's class name under the NikeName key.
                                ' Because the If chain tests names first, a priority-2 record
                                ' counts as InterRFQPoleModule only when its name matches none of
                                ' the named categories.
                                Dim compClassName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(onePar.id)), m_doc, "NikeName") ' ---获取构件的大类
                                Dim overHeight As Integer = 0
                                ' This IsCross measures the overlap between the record's range and
                                ' the wall's own height. Only overlapping records count, and
                                ' overHeight receives that overlap.
                                If IsCross(CInt(wallBottomHeight), CInt(wallTopHeight), onePar.upHeight, onePar.downHeight, overHeight) Then
                                    If compClassName = Pole_RoundStr OrElse compClassName = Pole_SquareStr Then
                                        ' Clipped length times overlap height, divided by 1000
                                        ' twice, turns a millimetre product into square metres: a
                                        ' 500-long piece with a 3000 overlap adds 1.5.
                                        reWallModuleInfo.interPoleModule += onePar.obj.CalcLen * overHeight / 1000 / 1000
                                    ElseIf compClassName = TWall_RectangleStr OrElse compClassName = TWall_ArcStr Then
                                        reWallModuleInfo.interTWallModule += onePar.obj.CalcLen * overHeight / 1000 / 1000
                                    ElseIf compClassName = BoardStr Then
                                        ' A board spanning more than 1000 vertically has its
                                        ' overlap replaced by its ply parameter. A 3000-tall board
                                        ' with ply 200 and CalcLen 500 then adds 0.1, and with no
                                        ' ply value it adds 0.
                                        If Abs(onePar.upHeight - onePar.downHeight) > 1000 Then ' ---如果是柱子, 计算其相交位置 
                                            overHeight = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(onePar.id)))
                                        End If
                                        reWallModuleInfo.interBoardModule += onePar.obj.CalcLen * overHeight / 1000 / 1000
                                    ElseIf onePar.priority = 2 Then ' ---如果是方变
                                        reWallModuleInfo.InterRFQPoleModule += onePar.obj.CalcLen * overHeight / 1000 / 1000
                                    End If
                                    ' The id is recorded whenever the heights overlap, even if no
                                    ' category matched. Its string form is the key, so each
                                    ' element enters the shared collection at most once across
                                    ' calls.
                                    If Not col3DCheckId.Contains(onePar.id.ToString) Then ' ---将id加载checkid中
                                        col3DCheckId.Add(onePar.id, onePar.id.ToString)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If

        ' When nothing passed the checks, the totals are left as the new TWallModuleInfo created
        ' them.
        Return reWallModuleInfo
    End Function
End Class
