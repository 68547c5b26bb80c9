' Measures where a girder's plan line overlaps other crossing girders and turns those overlaps
' into summed lengths and length-times-height amounts. Both overloads read the girder's elevations
' and the bounds of the board element curEle. They return early when the board's lower bound is
' not above the girder's, and they cap the girder's upper bound just under the board top. For each
' other girder whose vertical band crosses this one and whose area meets the girder line, the
' overlap is rebuilt as a line or arc, and it is dropped if a pole fully contains it. The first
' overload uses the girder line itself and splits the overlap length among relater, ruleRelater,
' bigger and CrossArea by comparing elevations; the second repeats the work on copies of the line
' moved to each side line and adds only to CrossArea.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CadLib
Imports GraphicsMathLib
Imports ComponentLib
Imports CommonLib
Imports ComponentProper
Imports Func
Imports ElevationLib
Imports ReportCommonLib
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Works on griderCal directly. relater is reset to zero, but bigger, ruleRelater and CrossArea
    ''' keep the caller's values and are only added to, so the caller must zero them for a fresh
    ''' total. boardPly is passed ByRef but only read. Poleobjs may be Nothing, which skips the pole
    ''' test.
    ''' </summary>
    Private Sub CalcGriderSubParam(colCrossGirder As Collection, griderCal As GraphicsBlock, girderElem As Element, ByRef boardPly As Integer, ByRef relater As Integer,
                                   ByRef bigger As Integer, ByRef ruleRelater As Double, ByRef CrossArea As Double,
                                   Poleobjs() As GraphicsBlock)
        ' A Nothing or empty collection returns before anything is written, so even relater keeps
        ' the caller's value.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            Return
        End If
        relater = 0
        '设置白区
        Dim SaveArea As New Collection
        '取得放置范围内大梁标高
        Dim Grierhigth As Integer = 0
        Dim GrierhigthDown As Integer = 0
        ' The third argument receives Grierhigth and the fourth GrierhigthDown; later calls for
        ' other girders rely on this same slot order.
        GetGriderHeight(m_doc, girderElem, Grierhigth, GrierhigthDown, m_app)
        '得到本梁的上下界
        Dim Qfupheight As Integer = 0
        Dim QfdownHigth As Integer = 0
        ' The bounds come back lower first, then upper.
        GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, QfdownHigth, Qfupheight)


        Dim boardudheight As Double = 0
        Dim boarddownHeight As Double = 0
        ' The board bounds come from curEle, the element being decorated, not from the girder.
        GetBoardAbsoluteUDHeight(m_doc, curEle, boardudheight, boarddownHeight) '得到房间上下界
        ' A board whose lower bound is not above the girder's lower bound contributes nothing, so
        ' the method returns with relater already zeroed.
        If boarddownHeight <= QfdownHigth Then '房间下界不大于构件下界
            Return
        End If
        If boardudheight < Qfupheight Then '压面上界小于构件上界时，不同
            ' Caps the girder top just under the board top: board top 3000 and girder top 3200
            ' give Qfupheight = 2998, with the Double converted implicitly to Integer.
            Qfupheight = boardudheight - 2
        End If

        Dim tgriderobj As GraphicsBlock = GetAreaObj(griderCal, GrierhigthDown / 2)
        Dim gBeginPt As New PointDouble
        Dim geendpt As New PointDouble
        If griderCal IsNot Nothing Then
            griderCal.GetBegEndPoint(gBeginPt, geendpt)
        End If

        For Each tGider As Element In colCrossGirder
            ' Skips the girder itself by comparing element ids, so it is never measured against
            ' its own area.
            If tGider.Id.IntegerValue = girderElem.Id.IntegerValue Then Continue For

            ' SaveArea is reused on every pass; clearing it keeps items 1 to 4 tied to this
            ' girder's overlap only.
            SaveArea.Clear()
            Dim tcolumnLine As GraphicsBlock = ConstructGirderAreaObj(tGider)
            ' A positive result means the girder line meets the other girder's area; the overlap's
            ' end points are then read as SaveArea(1),(2) and (3),(4), since Collection indexes
            ' start at 1.
            Dim areaResult As Integer = ComponentMath.LineArea(griderCal, tcolumnLine, SaveArea)
            If areaResult <= 0 Then
                Continue For
            End If
            '得到上个对象的上下界
            Dim Tqfupheight As Integer = 0
            Dim tQfdownHigth As Integer = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, tGider, tQfdownHigth, Tqfupheight)
            Dim downHeight As Integer = 0
            ' IsCross compares the two vertical bands and fills downHeight, which later serves as
            ' the height in the CrossArea product.
            If IsCross(Qfupheight, QfdownHigth, Tqfupheight, tQfdownHigth, downHeight) Then

                Dim tline As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, tGider)
                Dim tBeginPt As New PointDouble
                Dim teendpt As New PointDouble
                If tline IsNot Nothing Then
                    tline.GetBegEndPoint(tBeginPt, teendpt)
                End If
                Dim tqfGriderUpHeight As Integer = 0
                Dim tqfGriderDownHigth As Integer = 0
                ' The other girder's first output lands in tqfGriderDownHigth, the same slot that
                ' filled Grierhigth above, so the comparisons below match like with like.
                GetGriderHeight(m_doc, tGider, tqfGriderDownHigth, tqfGriderUpHeight, m_app)

                Dim Bcross As Boolean = False
                ' Bcross is set when this girder's lower bound lies inside the other girder's
                ' band, ends included; for example, 100 within 50..300 gives True. It only gates
                ' ruleRelater.
                If QfdownHigth >= tQfdownHigth AndAlso QfdownHigth <= Tqfupheight Then
                    Bcross = True
                End If


                Dim abs As Integer = Math.Abs(Qfupheight - Tqfupheight)
                '计算第一个区域映射范围G
                If areaResult > 0 Then
                    Dim tcurve As GraphicsBlock = Nothing
                    ' The overlap piece keeps the girder's shape: a straight segment between the
                    ' two saved points for a polyline.
                    If TypeOf griderCal Is PolyLineBlock Then '生成Curve
                        tcurve = LayerObjectClass.ConstructGraphy(New PointDouble(SaveArea(1), SaveArea(2)), New PointDouble(SaveArea(3), SaveArea(4)))
                    ElseIf TypeOf griderCal Is ArcBlock Then
                        ' For an arc, the centre and radius come from the bounding rectangle, and
                        ' the saved end points (truncated by CInt) become start and end angles
                        ' about that centre; any other shape leaves tcurve Nothing.
                        Dim orpt As PointDouble = ComponentMath.GetOriginPtByMbr(griderCal.DblMbr)
                        Dim tRadius As Double = ComponentMath.GetRadiusByMbr(griderCal.DblMbr)
                        Dim tbangle As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(SaveArea(1)), CInt(SaveArea(2))), orpt)
                        Dim endangle As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(SaveArea(3)), CInt(SaveArea(4))), orpt)
                        tcurve = LayerObjectClass.ConstructGraphy1(orpt, tRadius, tbangle, endangle)
                    End If

                    Dim poleData As Integer = 0
                    Dim existData As Double = 0
                    If Poleobjs IsNot Nothing Then
                        For poleData = 0 To Poleobjs.Length - 1
                            ' The first pole that fully contains the overlap piece ends the loop
                            ' early.
                            If LayerObjectClass.IsFullContain(Poleobjs(poleData), tcurve) Then Exit For
                            Dim tSaveAreatemp As New Collection

                            '墙体线与传入构件线求交点
                            Dim result As Integer = ComponentMath.LineArea(tcurve, Poleobjs(poleData), tSaveAreatemp)
                            If result > 0 Then
                                existData = existData + MathClass.CalcDistance(tSaveAreatemp(1), tSaveAreatemp(2), tSaveAreatemp(3), tSaveAreatemp(4))
                            End If
                        Next

                        ' A loop that runs to its end leaves poleData equal to Poleobjs.Length, so
                        ' a smaller value means a pole contains the piece. Continue For then moves
                        ' to the next crossing girder. An empty array runs no passes and skips
                        ' nothing.
                        If poleData < Poleobjs.Length Then Continue For
                    End If

                    ' Both operands are Integer, so the 0.01 tolerance amounts to exact equality.
                    ' When the values are equal, the overlap counts toward relater, and also
                    ' toward ruleRelater when Bcross holds and IsBigger agrees.
                    If Math.Abs(Grierhigth - tqfGriderDownHigth) < 0.01 Then

                        ' The length is stored as Integer, so a fractional distance is rounded
                        ' before it is summed.
                        Dim mapdata1 As Integer = ComponentMath.CalcDistance(SaveArea(1), SaveArea(2), SaveArea(3), SaveArea(4))
                        relater += mapdata1
                        '得到规则大于
                        If Bcross Then
                            If IsBigger(girderElem, tGider, False) Then
                                ruleRelater += mapdata1
                            End If
                        End If
                        '相等时的算法
                        CrossArea += 0

                    ElseIf Math.Abs(downHeight - Grierhigth) < 0.1 Then
                        ' When the height from IsCross equals Grierhigth, the overlap length goes
                        ' only into relater.
                        Dim mapdata1 As Integer = ComponentMath.CalcDistance(SaveArea(1), SaveArea(2), SaveArea(3), SaveArea(4))
                        relater += mapdata1
                        CrossArea += 0
                    Else
                        '计算压面区域映射范围
                        Dim mapdata2 As Integer = ComponentMath.CalcDistance(SaveArea(1), SaveArea(2), SaveArea(3), SaveArea(4))
                        relater += 0
                        '相交时求交的最大高度
                        If downHeight <= boardPly Then
                            ' Only the part of downHeight above boardPly counts: an overlap of 300
                            ' with downHeight 150 and boardPly 100 adds 300 × 50 = 15000, while
                            ' downHeight 80 adds nothing.
                            CrossArea += mapdata2 * 0
                        Else
                            CrossArea += mapdata2 * (downHeight - boardPly)
                        End If
                        '小于时得到的乘数
                        If Grierhigth < tqfGriderDownHigth Then
                            ' bigger collects the overlap length only when this girder's value is
                            ' below the other girder's.
                            bigger += mapdata2
                        End If

                    End If

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 计算其他大梁的参数
    ''' </summary>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="griderCal"></param>
    ''' <param name="boardPly"></param>
    ''' <param name="relater"></param>
    ''' <param name="bigger"></param>
    ''' <param name="ruleRelater"></param>
    ''' <param name="CrossArea"></param>
    Private Sub CalcGriderSubParam(colCrossGirder As Collection, griderCal As GraphicsBlock, girderElem As Element, girderSideLineGraphys() As GraphicsBlock, boardPly As Integer, ByRef relater As Integer,
                                   ByRef bigger As Integer, ByRef ruleRelater As Double, ByRef CrossArea As Double,
                                   Poleobjs() As GraphicsBlock)
        ' This overload walks side lines instead of the girder line itself. relater is reset and
        ' then gets only zero additions; bigger and ruleRelater are left as passed in, and
        ' boardPly is ByVal. Only CrossArea changes, and it keeps adding to the caller's value.
        Dim tgriderobj As GraphicsBlock
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            Return
        End If
        relater = 0
        '设置白区

        Dim SaveArea As New Collection
        '取得放置范围内大梁标高
        Dim Grierhigth As Integer = 0
        Dim GrierhigthDown As Integer = 0
        GetGriderHeight(m_doc, girderElem, Grierhigth, GrierhigthDown, m_app)

        '得到本梁的上下界
        Dim Qfupheight As Integer = 0
        Dim QfdownHigth As Integer = 0
        GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, QfdownHigth, Qfupheight)
        Dim boardudheight As Double = 0
        Dim boarddownHeight As Double = 0
        GetBoardAbsoluteUDHeight(m_doc, curEle, boardudheight, boarddownHeight) '得到房间上下界
        ' Same early exit and same cap on the upper bound as the first overload.
        If boarddownHeight <= QfdownHigth Then '房间下界不大于构件下界
            Return
        End If
        If boardudheight < Qfupheight Then '压面上界小于构件上界时，不同
            Qfupheight = boardudheight - 2
        End If

        ' Each side line gives one full pass over the crossing girders; Nothing entries are
        ' skipped.
        For Each girderSideLineGraphy As GraphicsBlock In girderSideLineGraphys
            If girderSideLineGraphy Is Nothing Then
                Continue For
            End If
            Dim girderSideBeginPoint As New PointDouble
            Dim girderSideEndPoint As New PointDouble
            girderSideLineGraphy.GetBegEndPoint(girderSideBeginPoint, girderSideEndPoint)
            ' The gap between this side line and the girder line sets how far the copy is moved.
            Dim distance As Double = GetTwoObjDist(girderSideLineGraphy, griderCal)

            Dim beginPoint As New PointDouble
            Dim endPoint As New PointDouble
            If griderCal IsNot Nothing Then
                griderCal.GetBegEndPoint(beginPoint, endPoint)
            End If

            ' GetMoveObj builds a copy of griderCal moved by that distance, with the side line's
            ' begin point as reference. When no copy results, the side is skipped.
            tgriderobj = GraphicsMathLib.LayerObjectClass.GetMoveObj(griderCal, distance, girderSideBeginPoint)

            Dim tGiderBeginPt As New PointDouble
            Dim tGiderEndPt As New PointDouble
            If tgriderobj Is Nothing Then
                Continue For
            End If
            tgriderobj.GetBegEndPoint(tGiderBeginPt, tGiderEndPt)


            For Each tGider As Element In colCrossGirder
                If tGider.Id.IntegerValue = girderElem.Id.IntegerValue Then Continue For
                '得到上个对象的上下界
                Dim Tqfupheight As Integer = 0
                Dim tQfdownHigth As Integer = 0
                GetQFAbsoluteUDHeight(m_doc, m_app, tGider, tQfdownHigth, Tqfupheight)

                Dim downHeight As Integer = 0
                ' Here the vertical crossing test runs before the plan overlap test, so LineArea
                ' runs only for girders whose bands cross.
                If IsCross(Qfupheight, QfdownHigth, Tqfupheight, tQfdownHigth, downHeight) Then

                    SaveArea.Clear()

                    Dim tcolumnLine As GraphicsBlock = ConstructGirderAreaObj(tGider)
                    ' The moved copy, not griderCal, is tested against the other girder's area.
                    Dim areaResult As Integer = ComponentMath.LineArea(tgriderobj, tcolumnLine, SaveArea)
                    If 0 >= areaResult Then
                        Continue For
                    End If
                    '大梁1
                    Dim tline As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tGider)
                    Dim tBeginPt As New PointDouble
                    Dim teendpt As New PointDouble
                    If tline IsNot Nothing Then
                        tline.GetBegEndPoint(tBeginPt, teendpt)
                    End If
                    Dim tqfGriderUpHeight As Integer = 0
                    Dim tqfGriderDownHigth As Integer = 0
                    ' Uses the same slot order as the first overload, so tqfGriderDownHigth
                    ' compares against Grierhigth like with like.
                    GetGriderHeight(m_doc, tGider, tqfGriderDownHigth, tqfGriderUpHeight, m_app)

                    '计算第一个区域映射范围G
                    If areaResult > 0 Then

                        Dim tcurve As GraphicsBlock = Nothing
                        ' The piece's shape follows the moved copy tgriderobj, rebuilt the same
                        ' way as in the first overload.
                        If TypeOf tgriderobj Is PolyLineBlock Then '生成Curve
                            tcurve = LayerObjectClass.ConstructGraphy(New PointDouble(SaveArea(1), SaveArea(2)), New PointDouble(SaveArea(3), SaveArea(4)))
                        ElseIf TypeOf tgriderobj Is ArcBlock Then
                            Dim orpt As PointDouble = ComponentMath.GetOriginPtByMbr(tgriderobj.DblMbr)
                            Dim tRadius As Double = ComponentMath.GetRadiusByMbr(tgriderobj.DblMbr)
                            Dim tbangle As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(SaveArea(1)), CInt(SaveArea(2))), orpt)
                            Dim endangle As Double = ComponentMath.GetLineAngle(New PointDouble(CInt(SaveArea(3)), CInt(SaveArea(4))), orpt)
                            tcurve = LayerObjectClass.ConstructGraphy1(orpt, tRadius, tbangle, endangle)
                        End If

                        Dim poleData As Integer = 0
                        Dim existData As Double = 0
                        If Poleobjs IsNot Nothing Then
                            For poleData = 0 To Poleobjs.Length - 1
                                If LayerObjectClass.IsFullContain(Poleobjs(poleData), tcurve) Then Exit For
                                Dim tSaveAreatemp As New Collection

                                '墙体线与传入构件线求交点
                                Dim result As Integer = ComponentMath.LineArea(tcurve, Poleobjs(poleData), tSaveAreatemp)
                                If result > 0 Then
                                    existData = existData + MathClass.CalcDistance(tSaveAreatemp(1), tSaveAreatemp(2), tSaveAreatemp(3), tSaveAreatemp(4))
                                End If
                            Next

                            ' As before, a pole containing the piece skips this crossing girder
                            ' and moves on to the next one.
                            If poleData < Poleobjs.Length Then Continue For
                        End If

                        ' All three branches add the same amount, the overlap × (downHeight −
                        ' boardPly) when positive. For example, an overlap of 200 with downHeight
                        ' 120 and boardPly 100 adds 4000 whichever branch is taken.
                        If Math.Abs(Grierhigth - tqfGriderDownHigth) < 0.01 Then
                            Dim mapdata1 As Integer = ComponentMath.CalcDistance(SaveArea(1), SaveArea(2), SaveArea(3), SaveArea(4))

                            If downHeight <= boardPly Then
                                CrossArea += mapdata1 * 0
                            Else
                                CrossArea += mapdata1 * (downHeight - boardPly)
                            End If
                        ElseIf Math.Abs(downHeight - Grierhigth) < 0.1 Then
                            Dim mapdata1 As Integer = ComponentMath.CalcDistance(SaveArea(1), SaveArea(2), SaveArea(3), SaveArea(4))
                            If downHeight <= boardPly Then
                                CrossArea += mapdata1 * 0
                            Else
                                CrossArea += mapdata1 * (downHeight - boardPly)
                            End If
                        Else
                            '计算压面区域映射范围
                            Dim mapdata2 As Integer = ComponentMath.CalcDistance(SaveArea(1), SaveArea(2), SaveArea(3), SaveArea(4))
                            relater += 0

                            If downHeight <= boardPly Then
                                CrossArea += mapdata2 * 0
                            Else
                                CrossArea += mapdata2 * (downHeight - boardPly)
                            End If

                        End If

                    End If
                End If
            Next
        Next
    End Sub
End Class
