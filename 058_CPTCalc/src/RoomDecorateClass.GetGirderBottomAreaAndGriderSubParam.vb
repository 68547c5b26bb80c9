' Measures where a girder's bottom strip and side lines run into columns and other girders, for
' quantity totals. GetGirderBottomArea cuts a strip beside the girder's calculation line out of a
' plan graphic and sums its area. It then adds the overlap with each neighbour to either a
' column-type total or a girder-type total, both passed ByRef. Both CalcGriderSubParam overloads
' intersect a calculation line with the plan outline of each vertically crossing girder, skip
' overlaps a column fully covers, and add lengths or length-times-height products to ByRef
' accumulators. All heights come from MemoryProperDataClass calls on m_doc and m_app, and both
' overloads first clamp the girder top to the board element in curEle.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns the total strip area. It returns 0, leaving poleArea and girderArea unchanged, when
    ''' TPGraphy or girderCalcLine is Nothing, when the girder has no component line graphic, or
    ''' when the strip does not overlap TPGraphy. poleArea and girderArea are only added to, so the
    ''' caller must set their starting values.
    ''' </summary>
    Private Function GetGirderBottomArea(ByVal curGirder As Element, ByVal girderCalcLine As GraphicsBlock, ByVal TPGraphy As GraphicsBlock, ByVal colCrossPole As Collection, ByVal colCrossGirder As Collection, ByRef poleArea As Double, ByRef girderArea As Double) As Double
        Dim girderClass As New GriderClass
        If TPGraphy Is Nothing OrElse girderCalcLine Is Nothing Then
            Return 0
        End If
        ' GetQFAbsoluteUDHeight fills the bottom level before the top level. GetGriderHeight
        ' supplies girderHeight, which sets both the offset and the width of the strip built
        ' below.
        Dim girderTopHeight As Double = 0.0
        Dim girderUpHeight As Double = 0
        Dim girderDownHeight As Double = 0
        Dim girderHeight As Double = 0
        '获取梁上口高度
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curGirder, girderDownHeight, girderUpHeight)
        '获取梁高度
        MemoryProperDataClass.GetGriderHeight(m_doc, curGirder, girderTopHeight, girderHeight, m_app)
        Dim sidePoint As PointDouble = Nothing
        Dim boardPoint As PointDouble = Nothing

        ''按照梁凸出梁段一定距离分两端构造梁平面图
        ''获取线段数组
        Dim girderSideLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curGirder)
        If girderSideLineGraphy Is Nothing Then
            Return 0
        End If
        ' sidePoint, the begin point of the component line, gives the direction in which the
        ' calculation line is shifted.
        girderSideLineGraphy.GetBegEndPoint(sidePoint, boardPoint)
        ' The strip is the calculation line moved half the girder height toward sidePoint, widened
        ' by CInt of that same half. For example, girderHeight 601 gives a 300.5 move and a width
        ' of 300, because CInt rounds halves to even.
        Dim girderFilletSidePointObj As GraphicsBlock = BaseGraphy.GetAreaObj(LayerObjectClass.GetMoveObj(girderCalcLine, girderHeight / 2.0, sidePoint), CInt(girderHeight / 2.0))
        Dim girderFilletTuoObjs() As GraphicsBlock = Nothing
        ' The pieces of TPGraphy that overlap the strip come back in girderFilletTuoObjs. Nothing
        ' there means no overlap, so the method returns 0.
        OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, TPGraphy, girderFilletSidePointObj, girderFilletTuoObjs)
        If girderFilletTuoObjs Is Nothing Then
            Return 0
        End If
        '求出阴角线的底面积
        Dim girderFilletArea As Double = 0
        ' The returned value is the sum over all pieces. The column and girder shares computed
        ' below are extra outputs and are not subtracted from it.
        For Each Tuoline As GraphicsBlock In girderFilletTuoObjs
            girderFilletArea += Tuoline.CalcArea
        Next
        Dim colCrossObjs As New Collection
        ' A column is collected only when its vertical range crosses the girder's and its plan
        ' outline, protruding or not, overlaps the strip.
        For Each crossPoleEle As Element In colCrossPole
            Dim crossPoleElevation As Double = 0
            Dim crossPoleUpHeight As Integer = 0
            Dim crossPoleDownHeight As Integer = 0
            '获取构建的上口Z高度
            MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crossPoleEle, crossPoleUpHeight, crossPoleDownHeight)
            If BaseGraphy.IsCross(crossPoleUpHeight, crossPoleDownHeight, girderUpHeight, girderDownHeight, crossPoleElevation) Then
                '获取柱边界平面图形，不论是否凸出
                Dim crossPoleAreaObj As GraphicsBlock = Nothing
                MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossPoleEle, crossPoleAreaObj)
                If crossPoleAreaObj IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(crossPoleAreaObj, girderFilletSidePointObj) Then
                    '如果柱子相交于梁，并且与该阴角障碍线相疫，则两者有碰撞
                    Dim overObj = New OverObjClass
                    overObj.obj = crossPoleAreaObj
                    overObj.id = crossPoleEle.Id.IntegerValue
                    overObj.upHeight = crossPoleUpHeight
                    overObj.downHeight = crossPoleDownHeight
                    colCrossObjs.Add(overObj)
                End If
            End If
        Next
        ' Other girders are filtered: the current girder itself is skipped by Id, and so is any
        ' element that is not located by a curve.
        For Each crossGirderEle As Element In colCrossGirder
            If crossGirderEle.Id.IntegerValue = curGirder.Id.IntegerValue Then
                Continue For
            End If
            '获取构建的高度
            If crossGirderEle.Location Is Nothing OrElse Not (TypeOf (crossGirderEle.Location) Is LocationCurve) Then
                Continue For
            End If
            Dim crossGirderTopHeight As Integer = 0
            Dim crossGirderBottomHeight As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossGirderEle, crossGirderBottomHeight, crossGirderTopHeight)
            Dim crossHeight As Double = 0
            ' This drops girders that do not cross vertically and lie wholly below the current
            ' girder's bottom.
            If BaseGraphy.IsCross(girderUpHeight, girderDownHeight, crossGirderTopHeight, crossGirderBottomHeight, crossHeight) = False AndAlso girderDownHeight > crossGirderTopHeight Then
                '如果构件不相交且在构件的上面
                Continue For
            End If

            ' A crossing girder is kept only when the current bottom is at or above its bottom and
            ' IsBigger(crossGirderEle, curGirder, False) is False. For example, a current bottom
            ' of 2500 against a neighbour bottom of 2600 is always skipped.
            Dim isSmaller As Boolean = False
            If girderDownHeight >= crossGirderBottomHeight Then
                If IsBigger(crossGirderEle, curGirder, False) Then
                    isSmaller = True
                End If
            Else
                isSmaller = True
            End If
            '如果梁与构建相交，或者梁高大于构件，或者构件角都没有相交过则不处理
            If isSmaller Then
                Continue For
            End If
            Dim girderAreaObj As GraphicsBlock = Nothing
            girderAreaObj = BaseGraphy.ConstructGirderAreaObj(crossGirderEle)

            ' The neighbour's plan outline from ConstructGirderAreaObj must overlap the strip to
            ' count.
            If OverlayClass.IsOverGraphy1(girderAreaObj, girderFilletSidePointObj) Then
                Dim overObj = New OverObjClass
                overObj.obj = girderAreaObj
                overObj.id = crossGirderEle.Id.IntegerValue
                overObj.upHeight = crossGirderTopHeight
                overObj.downHeight = crossGirderBottomHeight
                colCrossObjs.Add(overObj)
            End If
        Next
        ' Each strip piece is wrapped with the girder's vertical range and curEle's Id, and
        ' GetOverObjs gathers the collected neighbours that overlap it into a 1-based Collection.
        If colCrossObjs.Count > 0 Then
            For Each Tuoline As GraphicsBlock In girderFilletTuoObjs
                Dim overClass As New OverObjClass
                overClass.obj = Tuoline
                overClass.id = curEle.Id.IntegerValue
                overClass.upHeight = girderUpHeight
                overClass.downHeight = girderDownHeight
                Dim overObjCollection As Collection = Nothing
                GetOverObjs(overClass, colCrossObjs, overObjCollection)
                If overObjCollection Is Nothing OrElse overObjCollection.Count <= 0 Then
                    Continue For
                End If
                For iTgpTerrace = 1 To overObjCollection.Count
                    Dim overCls As OverObjClass = overObjCollection.Item(iTgpTerrace)
                    Dim assemblyCode = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(overCls.id)), m_doc, "")
                    ' The obj area of each returned object goes to poleArea when its class code is
                    ' one of the six listed, and to girderArea for any other code. A neighbour met
                    ' by several strip pieces is added once per piece.
                    If assemblyCode = "PB" OrElse assemblyCode = "PZ" OrElse assemblyCode = "PJ" OrElse assemblyCode = "PF" _
                        OrElse assemblyCode = "DZ" OrElse assemblyCode = "LZ" Then
                        poleArea += overCls.obj.CalcArea
                    Else
                        girderArea += overCls.obj.CalcArea
                    End If
                Next
            Next

        End If
        Return girderFilletArea
    End Function

    '统计遮挡柱子，长度
    Private Sub CalcGriderSubParam(ByVal colCrossGirder As Collection, ByVal griderCal As GraphicsBlock,
                                   ByVal girderElem As Element, ByRef boardPly As Integer, ByRef relater As Integer, ByRef bigger As Integer, ByRef ruleRelater As Double, ByRef CrossArea As Double, ByVal Poleobjs() As GraphicsBlock)
        ' A Nothing or empty collection leaves every ByRef output untouched. Otherwise relater
        ' restarts at 0, while bigger, ruleRelater and CrossArea keep adding to the caller's
        ' values.
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
            relater = 0
            Dim mbr As Collection = New Collection()
            Dim girderUpHeight As Integer = 0
            Dim girderDownHeight As Integer = 0
            '获取梁高度
            MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, girderUpHeight, girderDownHeight, m_app)

            ' griderUp and griderdown hold absolute levels. They are used for the
            ' vertical-crossing test, unlike girderUpHeight and girderDownHeight, which come from
            ' GetGriderHeight.
            Dim griderUp As Integer = 0
            Dim griderdown As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, griderdown, griderUp)
            Dim boardUp As Double = 0
            Dim boardDown As Double = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, Me.curEle, boardUp, boardDown)
            ' The method stops, with relater already 0, when the board bottom is at or below the
            ' girder bottom. Otherwise a board top below the girder top lowers griderUp; for
            ' example, a girder top of 3000 under a board top of 2900 tests crossings against
            ' 2900.
            If boardDown <= griderdown Then
                Return
            End If
            If boardUp < griderUp Then
                griderUp = boardUp
            End If
            '生成梁体抹灰物理边界线对象
            Dim midLineObj As GraphicsBlock = BaseGraphy.GetAreaObj(griderCal, girderDownHeight / 2)
            Dim sidePoint As New PointDouble
            Dim boardPoint As New PointDouble
            ''按照梁凸出梁段一定距离分两端构造梁平面图
            ''获取线段数组
            If griderCal IsNot Nothing Then
                griderCal.GetBegEndPoint(sidePoint, boardPoint)
            End If

            For Each crossGirderEle As Element In colCrossGirder
                If crossGirderEle.Id.IntegerValue = girderElem.Id.IntegerValue Then
                    Continue For
                End If
                '每个梁清空原有的点
                mbr.Clear()
                Dim midLineObjj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(crossGirderEle)
                ' LineArea returns the overlap length and writes x1, y1, x2, y2 into mbr at
                ' indexes 1 to 4. Clearing mbr beforehand keeps points from the previous girder
                ' out of this result.
                Dim mLen As Integer = ComponentMath.LineArea(griderCal, midLineObjj, mbr)
                If mLen <= 0 Then
                    Continue For
                End If
                Dim crossUpHeight As Integer = 0
                Dim crossDownHeight As Integer = 0
                '获取构建的高度
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossGirderEle, crossDownHeight, crossUpHeight)
                ' tmp receives the value IsCross writes out. It is used below as the height
                ' compared with boardPly and girderUpHeight.
                Dim tmp As Integer = 0
                '获取构建的上口Z高度
                If Not BaseGraphy.IsCross(griderUp, griderdown, crossUpHeight, crossDownHeight, tmp) Then
                    Continue For
                End If
                Dim crossGirderCalc As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirderEle)
                Dim crossSidePoint As New PointDouble
                Dim crossboardPoint As New PointDouble
                ''按照梁凸出梁段一定距离分两端构造梁平面图
                ''获取线段数组
                If crossGirderCalc IsNot Nothing Then
                    crossGirderCalc.GetBegEndPoint(crossSidePoint, crossboardPoint)
                End If
                Dim crossUp As Integer = 0
                Dim crossDown As Integer = 0
                '获取梁高度
                MemoryProperDataClass.GetGriderHeight(m_doc, crossGirderEle, crossDown, crossUp, m_app)
                Dim justRelater As Boolean = False
                ' justRelater is True when the girder's absolute bottom lies within the crossing
                ' girder's absolute range, both ends included.
                If griderdown >= crossDownHeight AndAlso griderdown <= crossUpHeight Then
                    justRelater = True
                End If
                Dim DifHight As Integer = Math.Abs(griderUp - crossUpHeight)
                If mLen > 0 Then
                    Dim objs As GraphicsBlock = Nothing
                    Dim count As Integer = 0
                    Dim area As Double
                    ' The overlap is rebuilt as its own graphic. A polyline gives a straight
                    ' segment between the two mbr points; an arc gives an arc with the centre and
                    ' radius taken from griderCal's bounds and angles measured to the two rounded
                    ' endpoints.
                    If TypeOf griderCal Is PolyLineBlock Then
                        objs = LayerObjectClass.ConstructGraphy(New PointDouble(mbr(1), mbr(2)), New PointDouble(mbr(3), mbr(4)))
                    ElseIf TypeOf griderCal Is ArcBlock Then
                        Dim origin = ComponentMath.GetOriginPtByMbr(griderCal.DblMbr)
                        Dim radius = ComponentMath.GetRadiusByMbr(griderCal.DblMbr)
                        Dim startVal = ComponentMath.GetLineAngle(New PointDouble(CInt(mbr(1)), CInt(mbr(2))), origin)
                        Dim endVal = ComponentMath.GetLineAngle(New PointDouble(CInt(mbr(3)), CInt(mbr(4))), origin)

                        objs = LayerObjectClass.ConstructGraphy1(origin, radius, startVal, endVal)
                    End If

                    count = 0
                    area = 0
                    ' If any column fully contains the overlap, Exit For leaves count below
                    ' Poleobjs.Length and the whole crossing girder is skipped. For example, with
                    ' 3 columns and the second containing it, count is 1. A full run, or an empty
                    ' array, ends with count equal to Length.
                    If Poleobjs IsNot Nothing Then
                        For count = 0 To Poleobjs.Length - 1
                            Dim isfullcontain = LayerObjectClass.IsFullContain(Poleobjs(count), objs)
                            If isfullcontain Then
                                Exit For
                            End If
                            Dim listA As New Collection()
                            If ComponentMath.LineArea(objs, Poleobjs(count), listA) Then
                                area += MathClass.CalcDistance(listA(1), listA(2), listA(3), listA(4))
                            End If
                        Next
                        If count < Poleobjs.Length Then
                            Continue For
                        End If
                    End If
                    ' When the girder's height value matches the neighbour's within 0.01, the
                    ' overlap length counts toward relater. It also counts toward ruleRelater when
                    ' justRelater holds and IsBigger(girderElem, crossGirderEle, False) is True.
                    If Math.Abs(girderUpHeight - crossDown) < 0.01 Then
                        Dim interval As Integer = ComponentMath.CalcDistance(mbr(1), mbr(2), mbr(3), mbr(4))
                        relater += interval
                        If justRelater Then
                            If IsBigger(girderElem, crossGirderEle, False) Then
                                ruleRelater += interval
                            End If
                        End If
                        CrossArea += 0
                    ElseIf Math.Abs(tmp - girderUpHeight) < 0.1 Then
                        Dim interval As Integer = ComponentMath.CalcDistance(mbr(1), mbr(2), mbr(3), mbr(4))
                        relater += interval
                        CrossArea += 0
                    Else
                        ' In every other case CrossArea gains the length times the part of tmp
                        ' above boardPly. For example, length 3000, tmp 600 and boardPly 120 add
                        ' 1,440,000, while tmp at or below 120 adds nothing. bigger also gains the
                        ' length when girderUpHeight is below crossDown. The length is stored as
                        ' an Integer, so CalcDistance's result is rounded.
                        Dim interval As Integer = ComponentMath.CalcDistance(mbr(1), mbr(2), mbr(3), mbr(4))
                        relater += 0
                        If tmp <= boardPly Then
                            CrossArea += interval * 0
                        Else
                            CrossArea += interval * (tmp - boardPly)
                        End If
                        If girderUpHeight < crossDown Then
                            bigger = bigger + interval
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    '统计遮挡梁体，长度
    Private Sub CalcGriderSubParam(ByVal colCrossGirder As Collection, ByVal griderCal As GraphicsBlock,
                                   ByVal girderElem As Element, ByVal girderSideLineGraphys() As GraphicsBlock, ByVal boardPly As Integer, ByRef relater As Integer, ByRef bigger As Integer, ByRef ruleRelater As Double, ByRef CrossArea As Double, ByVal Poleobjs() As GraphicsBlock)
        ' Same guards and clamping as the other overload, but boardPly is passed by value and each
        ' side line is measured separately. After relater is reset, only CrossArea is added to;
        ' bigger and ruleRelater keep the caller's values.
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
            relater = 0
            Dim mbr As Collection = New Collection()
            Dim girderUpHeight As Integer = 0
            Dim girderDownHeight As Integer = 0
            '获取梁高度
            MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, girderUpHeight, girderDownHeight, m_app)

            Dim griderUp As Integer = 0
            Dim griderdown As Integer = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, griderdown, griderUp)
            Dim boardUp As Double = 0
            Dim boardDown As Double = 0
            MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, Me.curEle, boardUp, boardDown)
            If boardDown <= griderdown Then
                Return
            End If
            If boardUp < griderUp Then
                griderUp = boardUp
            End If
            ' For each side line, the calculation line is moved GetTwoObjDist toward the side
            ' line's begin point, so overlaps are measured along that face rather than along the
            ' axis. A neighbour met by two side lines is therefore counted once per line.
            For Each linegra As GraphicsBlock In girderSideLineGraphys
                If linegra Is Nothing Then
                    Continue For
                End If
                Dim sidePoint As New PointDouble
                Dim boardPoint As New PointDouble
                linegra.GetBegEndPoint(sidePoint, boardPoint)
                Dim TwoObjDist As Double = GetTwoObjDist(linegra, griderCal)
                Dim sidePoint1 As New PointDouble
                Dim boardPoint1 As New PointDouble
                If griderCal IsNot Nothing Then
                    griderCal.GetBegEndPoint(sidePoint1, boardPoint1)
                End If

                Dim griderModiftyObj As GraphicsBlock = LayerObjectClass.GetMoveObj(griderCal, TwoObjDist, sidePoint)
                If griderModiftyObj Is Nothing Then
                    Continue For
                End If
                Dim bPoint As New PointDouble
                Dim ePoint As New PointDouble
                griderModiftyObj.GetBegEndPoint(bPoint, ePoint)
                For Each crossGirderEle As Element In colCrossGirder
                    If crossGirderEle.Id.IntegerValue = girderElem.Id.IntegerValue Then
                        Continue For
                    End If
                    Dim crossTopHeight As Integer = 0
                    Dim crossBottomHeight As Integer = 0
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossGirderEle, crossBottomHeight, crossTopHeight)
                    Dim crossTmp As Integer = 0
                    ' Here the vertical-crossing test runs before the plan intersection. Both are
                    ' skip conditions, so the order does not change which girders are counted.
                    If Not BaseGraphy.IsCross(griderUp, griderdown, crossTopHeight, crossBottomHeight, crossTmp) Then
                        Continue For
                    End If
                    '每个梁清空原有的点
                    mbr.Clear()
                    Dim girderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(crossGirderEle)
                    ' mbr is cleared for each neighbour before LineArea fills it from the moved
                    ' line.
                    Dim mLen As Integer = ComponentMath.LineArea(griderModiftyObj, girderAreaObj, mbr)
                    If mLen <= 0 Then
                        Continue For
                    End If

                    Dim crossGirderCalc As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirderEle)
                    Dim crossSidePoint As New PointDouble
                    Dim crossboardPoint As New PointDouble
                    ''按照梁凸出梁段一定距离分两端构造梁平面图
                    ''获取线段数组
                    If crossGirderCalc IsNot Nothing Then
                        crossGirderCalc.GetBegEndPoint(crossSidePoint, crossboardPoint)
                    End If
                    Dim crossUp As Integer = 0
                    Dim crossDown As Integer = 0
                    '获取梁高度
                    MemoryProperDataClass.GetGriderHeight(m_doc, crossGirderEle, crossDown, crossUp, m_app)

                    If mLen > 0 Then
                        Dim objs As GraphicsBlock = Nothing
                        Dim count As Integer = 0
                        Dim area As Double
                        ' The overlap is rebuilt from the moved line exactly as in the other
                        ' overload: a straight segment for a polyline, or an arc from the moved
                        ' arc's centre and radius.
                        If TypeOf griderModiftyObj Is PolyLineBlock Then
                            objs = LayerObjectClass.ConstructGraphy(New PointDouble(mbr(1), mbr(2)), New PointDouble(mbr(3), mbr(4)))
                        ElseIf TypeOf griderModiftyObj Is ArcBlock Then
                            Dim origin = ComponentMath.GetOriginPtByMbr(griderModiftyObj.DblMbr)
                            Dim radius = ComponentMath.GetRadiusByMbr(griderModiftyObj.DblMbr)
                            Dim startVal = ComponentMath.GetLineAngle(New PointDouble(CInt(mbr(1)), CInt(mbr(2))), origin)
                            Dim endVal = ComponentMath.GetLineAngle(New PointDouble(CInt(mbr(3)), CInt(mbr(4))), origin)

                            objs = LayerObjectClass.ConstructGraphy1(origin, radius, startVal, endVal)
                        End If

                        count = 0
                        area = 0
                        ' A column fully containing the overlap skips this neighbour for this side
                        ' line only.
                        If Poleobjs IsNot Nothing Then
                            For count = 0 To Poleobjs.Length - 1
                                Dim isfullcontain = LayerObjectClass.IsFullContain(Poleobjs(count), objs)
                                If isfullcontain Then
                                    Exit For
                                End If
                                Dim listA As New Collection()
                                If ComponentMath.LineArea(objs, Poleobjs(count), listA) Then
                                    area += MathClass.CalcDistance(listA(1), listA(2), listA(3), listA(4))
                                End If
                            Next
                            If count < Poleobjs.Length Then
                                Continue For
                            End If
                        End If
                        ' All three branches add the same amount: the length times (crossTmp -
                        ' boardPly) when crossTmp exceeds boardPly, and 0 otherwise. For example,
                        ' length 2400, crossTmp 500 and boardPly 100 add 960,000 to CrossArea.
                        If Math.Abs(girderUpHeight - crossDown) < 0.01 Then
                            Dim interval As Integer = ComponentMath.CalcDistance(mbr(1), mbr(2), mbr(3), mbr(4))
                            If crossTmp <= boardPly Then
                                CrossArea += interval * 0
                            Else
                                CrossArea += interval * (crossTmp - boardPly)
                            End If
                        ElseIf Math.Abs(crossTmp - girderUpHeight) < 0.1 Then
                            Dim interval As Integer = ComponentMath.CalcDistance(mbr(1), mbr(2), mbr(3), mbr(4))
                            If crossTmp <= boardPly Then
                                CrossArea += interval * 0
                            Else
                                CrossArea += interval * (crossTmp - boardPly)
                            End If
                        Else
                            Dim interval As Integer = ComponentMath.CalcDistance(mbr(1), mbr(2), mbr(3), mbr(4))
                            relater += 0
                            If crossTmp <= boardPly Then
                                CrossArea += interval * 0
                            Else
                                CrossArea += interval * (crossTmp - boardPly)
                            End If
                        End If
                    End If
                Next
            Next
        End If
    End Sub


End Class
