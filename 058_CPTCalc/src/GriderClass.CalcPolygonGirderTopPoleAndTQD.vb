' Measures how much of the current girder's plan area is overlapped by crossing columns, walls and
' other main girders at overlapping heights, and gathers the section TQD values and overlap counts
' used for the lap check. Both area functions follow one path: read the girder's height range,
' keep candidates whose range crosses it, intersect their plan graphics with the girder's, and
' store each piece as an OverObjClass. GetOverObj then filters the pieces, and the matching
' pieces' CalcArea values are summed. GetPoleTQD1 fills PoleObjs with the column shapes the girder
' midline hits, and GetTWallTQD1 reads that array to skip wall ends covered by a column.
' GetPoleTQD1 therefore has to run first. The AddGirderParam overloads wrap one girder into an
' OverObjClass and append it to one to three collections, and optionally to a shape array.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports RevitLib.RevitDBOClass

Partial Public Class GriderClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 获取承台上与主梁相关的柱墙构件
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CalcPolygonGirderTopPoleArea(girder As Element, girderAreaGraphy As GraphicsBlock, _
                                          colCrossKQZ As Collection, ByRef poleObjParam As Collection) As Double
        Dim girderArea As Double = 0
        ' With no candidates the function returns 0 before poleObjParam is reassigned, so the
        ' caller's collection is left as it was.
        If colCrossKQZ Is Nothing OrElse colCrossKQZ.Count = 0 Then Return girderArea
        '1.根据主梁的上下高度为条件计算柱墙情况
        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        ' GetQFAbsoluteUDHeight takes the down height before the up height, while
        ' GetPoleAbsoluteUDHeight below is passed up then down; the variables must follow each
        ' callee's order or the range is inverted.
        GetQFAbsoluteUDHeight(m_doc, m_app, girder, downHeight, upHeight)
        Dim girderObj As New OverObjClass
        girderObj.obj = girderAreaGraphy
        girderObj.id = girder.Id.IntegerValue
        girderObj.upHeight = upHeight
        girderObj.downHeight = downHeight

        ' Because poleObjParam is ByRef, the caller's collection is replaced, and anything it held
        ' before is dropped from the filtering below.
        poleObjParam = New Collection
        '计算与柱墙相关的面积
        For Each ele As Element In colCrossKQZ
            Dim polepUpHeight As Double = 0
            Dim poleDownHeight As Double = 0
            GetPoleAbsoluteUDHeight(m_doc, ele, polepUpHeight, poleDownHeight)

            ' The heights are rounded to Integer by CInt (banker's rounding at .5) only for this
            ' pre-filter, so 2999.6 becomes 3000. The final check further down uses the unrounded
            ' Doubles.
            Dim maxU As Integer = CInt(upHeight)
            Dim maxD As Integer = CInt(downHeight)
            Dim minU As Integer = CInt(polepUpHeight)
            Dim minD As Integer = CInt(poleDownHeight)

            Dim nOverState As Integer = 0
            ' Only the boolean result is used; nOverState is not read afterwards.
            If Not IsCross(maxU, maxD, minU, minD, nOverState) Then Continue For

            Dim poleGraphy As GraphicsBlock = Nothing
            GetComponentAreaGraphy(m_doc, m_app, ele, poleGraphy)
            If poleGraphy Is Nothing Then Continue For

            Dim overGraphy() As GraphicsBlock = Nothing
            ' The intersection can return several separate pieces. Each piece is stored with the
            ' crossing element's id and height range, so one column may contribute more than one
            ' entry.
            GetOverGraphy(CadObj, girderAreaGraphy, poleGraphy, overGraphy)
            If overGraphy Is Nothing Then Continue For

            For Each polelyt As GraphicsBlock In overGraphy
                Dim poleObj As New OverObjClass
                poleObj.obj = polelyt
                poleObj.id = ele.Id.IntegerValue
                poleObj.upHeight = polepUpHeight
                poleObj.downHeight = poleDownHeight
                poleObjParam.Add(poleObj)
            Next
        Next
        '判断上下高度遮挡 
        Dim overObjs As Collection = Nothing
        ' GetOverObj receives the girder entry together with every piece, and only the pieces it
        ' returns in overObjs are summed below.
        GetOverObj(girderObj, poleObjParam, overObjs)
        '2.汇总结果
        If overObjs Is Nothing OrElse
            overObjs.Count = 0 Then Return girderArea
        Dim judge As Judgement = New Judgement
        For i As Integer = 1 To overObjs.Count
            Dim ot As OverObjClass = CType(overObjs(i), OverObjClass)
            ' An id of 0 cannot be resolved to an element, so that entry is skipped.
            If IsDBNull(ot.id) OrElse ot.id = 0 Then Continue For
            Dim ele As Element = m_doc.GetElement(New ElementId(ot.id))
            Dim element_name As String = GetComponentClassName(ele, m_doc, _
                                                      btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
            ' Only pieces whose element class name IsPole accepts are counted. Other entries
            ' returned by GetOverObj add nothing to the total.
            If judge.IsPole(element_name) Then
                Dim nOverState As Integer = 0
                ' The height test is repeated here with the Double values, so a piece kept by the
                ' rounded pre-filter can still be dropped at this point.
                If IsCross(upHeight, downHeight, ot.upHeight, ot.downHeight, nOverState) Then
                    girderArea += ot.obj.CalcArea
                End If
            End If
        Next
        Return girderArea
    End Function

    ''' <summary>
    ''' 获取承台上与主梁相关的梁构件
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CalcPolygonGirderTopPoleGirder(girder As Element, girderAreaGraphy As GraphicsBlock, _
                                          colCrossGirder As Collection, poleObjParam As Collection) As Double
        ' Uses the same pipeline as the column version, with four differences: it appends to the
        ' collection passed in, skips lower-numbered elements, reads candidate heights with
        ' GetQFAbsoluteUDHeight, and counts only pieces that IsMainGirder accepts.
        Dim girderArea As Double = 0
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return girderArea
        '1.根据主梁的上下高度为条件计算柱墙情况
        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        GetQFAbsoluteUDHeight(m_doc, m_app, girder, downHeight, upHeight)
        Dim girderObj As New OverObjClass
        girderObj.obj = girderAreaGraphy
        girderObj.id = girder.Id.IntegerValue
        girderObj.upHeight = upHeight
        girderObj.downHeight = downHeight

        ' poleObjParam is ByVal, so a collection created here is not seen by the caller. Pieces
        ' added to a collection the caller passed in are seen, because the same object is used.
        If poleObjParam Is Nothing Then poleObjParam = New Collection
        '计算与梁相关的面积
        For Each ele As Element In colCrossGirder
            '为了提高速度主梁只比较比自己编号大的构件
            If ele.Id.IntegerValue < girder.Id.IntegerValue Then Continue For

            Dim polepUpHeight As Double = 0
            Dim poleDownHeight As Double = 0
            ' Candidates here are girders, so their heights come from the same down-then-up call
            ' used for the current girder.
            GetQFAbsoluteUDHeight(m_doc, m_app, ele, poleDownHeight, polepUpHeight)

            Dim maxU As Integer = CInt(upHeight)
            Dim maxD As Integer = CInt(downHeight)
            Dim minU As Integer = CInt(polepUpHeight)
            Dim minD As Integer = CInt(poleDownHeight)

            Dim nOverState As Integer = 0
            If Not IsCross(maxU, maxD, minU, minD, nOverState) Then Continue For

            Dim poleGraphy As GraphicsBlock = Nothing
            GetComponentAreaGraphy(m_doc, m_app, ele, poleGraphy)
            If poleGraphy Is Nothing Then Continue For

            Dim overGraphy() As GraphicsBlock = Nothing
            GetOverGraphy(CadObj, girderAreaGraphy, poleGraphy, overGraphy)
            If overGraphy Is Nothing Then Continue For

            For Each polelyt As GraphicsBlock In overGraphy
                Dim poleObj As New OverObjClass
                poleObj.obj = polelyt
                poleObj.id = ele.Id.IntegerValue
                poleObj.upHeight = polepUpHeight
                poleObj.downHeight = poleDownHeight
                poleObjParam.Add(poleObj)
            Next
        Next
        '判断上下高度遮挡 
        Dim overObjs As Collection = Nothing
        GetOverObj(girderObj, poleObjParam, overObjs)
        '2.汇总结果
        If overObjs Is Nothing OrElse
            overObjs.Count = 0 Then Return girderArea
        Dim judge As Judgement = New Judgement
        For i As Integer = 1 To overObjs.Count
            Dim ot As OverObjClass = CType(overObjs(i), OverObjClass)
            If IsDBNull(ot.id) OrElse ot.id = 0 Then Continue For
            Dim ele As Element = m_doc.GetElement(New ElementId(ot.id))
            Dim element_name As String = GetComponentClassName(ele, m_doc, _
                                                      btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
            If judge.IsMainGirder(element_name) Then
                Dim nOverState As Integer = 0
                If IsCross(upHeight, downHeight, ot.upHeight, ot.downHeight, nOverState) Then
                    girderArea += ot.obj.CalcArea
                End If
            End If
        Next
        Return girderArea
    End Function

    ''' <summary>
    ''' 获取搭接柱的截面TQD值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetPoleTQD1(girderTQD As Integer, hntQD As Integer, ByRef pcount As Integer, ByRef PoleObjs() As GraphicsBlock, ByRef PoleTQD As String)
        ' Reads the class fields colKQZ, curEle and GriderMidLine. If there are no columns,
        ' PoleObjs, pcount and PoleTQD are left unchanged.
        If colKQZ Is Nothing OrElse colKQZ.Count = 0 Then Exit Sub

        '计算主梁的截面TQD值
        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        Dim intKSTQD As Integer = 0
        Dim intZZTQD As Integer = 0
        GetQFAbsoluteUDHeight(m_doc, m_app, curEle, downHeight, upHeight)
        ' intKSTQD holds the girder's rounded bottom height and intZZTQD its rounded top height.
        ' Each column's range is compared against these two values.
        intKSTQD = CInt(downHeight)
        intZZTQD = CInt(upHeight)


        For Each pole As Element In colKQZ
            Dim polelazj, poleVerc As Integer
            ' The column heights come back directly into Integer variables, so no CInt is needed
            ' here.
            GetPoleAbsoluteUDHeight(m_doc, pole, polelazj, poleVerc)

            Dim intLazj As Integer = polelazj
            Dim intverc As Integer = poleVerc

            '从头到尾都没有扫描到,表明可以搭接 
            If IsCross(intKSTQD, intZZTQD, intLazj, intverc) = False Then Continue For

            Dim componentGraphy As GraphicsBlock = Nothing
            GetComponentAreaGraphy(m_doc, m_app, pole, componentGraphy)
            If componentGraphy Is Nothing Then Continue For

            ' LineArea measures how the girder midline meets the column's plan graphic. Zero means
            ' the midline misses the column, and that column is ignored.
            Dim linearea As Integer = LineArea(GriderMidLine, componentGraphy)

            '获取柱构件的截面TQD值 
            If linearea > 0 Then
                '提供物理搭接的实体
                If PoleObjs Is Nothing Then
                    ' The array grows by one slot per hit. ReDim Preserve to the old Length gives
                    ' one more element, so with Length 2 the new slot is index 2, which equals
                    ' Length - 1 after resizing.
                    ReDim PoleObjs(0)
                Else
                    ReDim Preserve PoleObjs(PoleObjs.Length)
                End If
                ' The column shape is recorded whether or not it passes the TQD test below, so
                ' GetTWallTQD1 sees every column the midline hits.
                PoleObjs(PoleObjs.Length - 1) = componentGraphy

                Dim PoleheigtTQD As Integer
                Dim PoleWidthTQD As Integer
                Dim PoleCJBH As String = String.Empty
                Dim strMark As String = GetProperValue(pole, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
                GetTQD(pole, strMark, PoleWidthTQD, PoleheigtTQD, PoleCJBH)
                '判断是否满足搭接条件 
                If PoleWidthTQD - girderTQD > hntQD Then
                    ' PoleTQD is overwritten by each passing column, so the last one wins, while
                    ' pcount accumulates every passing column's linearea.
                    PoleTQD = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(24750) & PoleWidthTQD
                    pcount += linearea
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 获取墙墙上的Twall的截面TQD值 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetTWallTQD1(girderTQD As Integer, hntQD As Integer, PoleObjs() As GraphicsBlock, ByRef twallcount As Integer, ByRef ZQTQD As String)
        ' Uses the same height pre-filter as GetPoleTQD1, applied to the walls in colTwall and
        ' measured against curEle.
        If colTwall Is Nothing OrElse colTwall.Count = 0 Then Exit Sub
        '计算主梁的截面TQD值 
        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        Dim intKSTQD As Integer = 0
        Dim intZZTQD As Integer = 0
        GetQFAbsoluteUDHeight(m_doc, m_app, curEle, downHeight, upHeight)
        intKSTQD = CInt(downHeight)
        intZZTQD = CInt(upHeight)


        For Each pole As Element In colTwall

            Dim polelazj, poleVerc As Integer
            ' The wall's own Document is passed here rather than m_doc.
            GetWallAbsoluteUDHeight(pole.Document, pole, polelazj, poleVerc)

            Dim intLazj As Integer = polelazj
            Dim intverc As Integer = poleVerc

            '从头到尾都没有扫描到,表明可以搭接 
            If IsCross(intKSTQD, intZZTQD, intLazj, intverc) = False Then Continue For
            '排除平行于起点钢筋的构件
            If IsParallelObj(GetWallMidlineObj(pole), Me.CurGraphy) Then Continue For

            Dim wallCompentGraphy As GraphicsBlock = GetWallGraphy(pole)
            '是否与梁相交 
            Dim linePoints As Collection = Nothing
            ' linePoints is filled by LineArea. Its items are read as 1-based coordinates below:
            ' items 3 and 4 for a single hit, and items 1 to 4 for two points.
            Dim linearea As Integer = LineArea(GriderMidLine, wallCompentGraphy, linePoints)
            If linearea = 0 Then Continue For

            '获取柱构件的截面TQD值 
            Dim PoleheigtTQD As Integer
            Dim PoleWidthTQD As Integer
            Dim Polewallcjbh As String = String.Empty
            Dim strMark As String = GetProperValue(pole, m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
            GetTQD(pole, strMark, PoleWidthTQD, PoleheigtTQD, Polewallcjbh)
            '判断是否满足搭接条件 
            If PoleWidthTQD - girderTQD > hntQD Then
                ' ZQTQD is overwritten by each passing wall, so the last passing wall sets the
                ' value.
                ZQTQD = CStr(PoleWidthTQD)  '暂先这样
                '墙中只有一个点与梁重叠则把墙长加到搭接长度上去
                If linearea = 1 Then
                    Dim wallpt0 As PointDouble
                    wallpt0.X = CDbl(linePoints(3))
                    wallpt0.Y = CDbl(linePoints(4))

                    If PoleObjs IsNot Nothing Then
                        Dim maxIndex As Integer = PoleObjs.Length - 1
                        Dim ii As Integer = 0
                        Do While ii <= maxIndex
                            If IsVisible(PoleObjs(ii), wallpt0) Then
                                Exit Do
                            End If
                            ii += 1
                        Loop
                        ' ii reaches Length only when the loop ran to the end without finding a
                        ' covering column.
                        If ii >= PoleObjs.Length Then
                            twallcount += linearea
                        End If
                    Else
                        twallcount += linearea

                    End If
                Else
                    ' Each end counts 1 unless some column shape covers it. For example, with one
                    ' end inside a column, 1 is added. When columns are recorded this branch adds
                    ' 0 to 2 whatever linearea is; when none are recorded it adds linearea.
                    Dim wallObjCount0 As Integer = 1
                    Dim wallObjCount3 As Integer = 1
                    Dim wallpt0, wallpt3 As PointDouble
                    wallpt0.X = CDbl(linePoints(1))
                    wallpt0.Y = CDbl(linePoints(2))

                    wallpt3.X = CDbl(linePoints(3))
                    wallpt3.Y = CDbl(linePoints(4))

                    If PoleObjs IsNot Nothing Then
                        Dim maxIndex As Integer = PoleObjs.Length - 1
                        Dim ii As Integer = 0
                        Do While ii <= maxIndex
                            If IsVisible(PoleObjs(ii), wallpt0) Then
                                wallObjCount0 = 0
                            End If

                            If IsVisible(PoleObjs(ii), wallpt3) Then
                                wallObjCount3 = 0
                            End If
                            ii += 1
                        Loop
                        twallcount += wallObjCount0 + wallObjCount3
                    Else
                        twallcount += linearea
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' 获取梁构件只有起点钢筋的粗算需要的参数
    ''' </summary>
    ''' <param name="objParam"></param>
    ''' <remarks></remarks>
    Private Sub AddGirderParam(girder As Element, girderAreaGraphy As GraphicsBlock, girderUpheight As Double, girderDownheight As Double, _
                               ByRef objParam As Collection)

        ' Appends one OverObjClass built from the girder's graphic, id and height range to
        ' objParam, creating the collection if it is Nothing.
        If objParam Is Nothing Then objParam = New Collection
        '记录柱墙相关的面积
        Dim girderObj As New OverObjClass
        girderObj.obj = girderAreaGraphy
        girderObj.id = girder.Id.IntegerValue
        girderObj.upHeight = girderUpheight
        girderObj.downHeight = girderDownheight
        objParam.Add(girderObj)
    End Sub

    ''' <summary>
    ''' 获取梁构件只有起点钢筋的粗算需要的参数
    ''' </summary>
    ''' <param name="objParam1"></param>
    ''' <remarks></remarks>
    Private Sub AddGirderParam(girder As Element, girderAreaGraphy As GraphicsBlock, girderUpheight As Double, girderDownheight As Double, _
                               ByRef objParam1 As Collection, ByRef objParam2 As Collection, ByRef poleObjs() As GraphicsBlock)

        ' Both collections receive the same girderObj instance.
        If objParam1 Is Nothing Then objParam1 = New Collection
        If objParam2 Is Nothing Then objParam2 = New Collection
        '记录柱墙相关的面积 
        Dim girderObj As New OverObjClass
        girderObj.obj = girderAreaGraphy
        girderObj.id = girder.Id.IntegerValue
        girderObj.upHeight = girderUpheight
        girderObj.downHeight = girderDownheight
        objParam1.Add(girderObj)
        objParam2.Add(girderObj)
        '记录柱子的实体，用于判断梁梁搭接的遮挡情况
        If poleObjs Is Nothing Then
            ' The girder's graphic is appended to poleObjs by the same grow-by-one method used in
            ' GetPoleTQD1.
            ReDim poleObjs(0)
        Else
            ReDim Preserve poleObjs(poleObjs.Length)
        End If
        poleObjs(poleObjs.Length - 1) = girderAreaGraphy

    End Sub
    ''' <summary>
    ''' 获取梁构件上下钢筋的粗算需要的参数
    ''' </summary>
    ''' <param name="objParam2"></param>
    ''' <remarks></remarks>
    Private Sub AddGirderParam(girder As Element, girderAreaGraphy As GraphicsBlock, girderUpheight As Double, girderDownheight As Double, _
                               ByRef objParam1 As Collection, ByRef objParam2 As Collection, ByRef objParam3 As Collection, ByRef poleObjs() As GraphicsBlock)

        ' The three-collection overload adds the same girderObj to all three collections and also
        ' records the graphic in poleObjs.
        If objParam1 Is Nothing Then objParam1 = New Collection
        If objParam2 Is Nothing Then objParam2 = New Collection
        If objParam3 Is Nothing Then objParam3 = New Collection

        '记录柱墙相关的面积 
        Dim girderObj As New OverObjClass
        girderObj.obj = girderAreaGraphy
        girderObj.id = girder.Id.IntegerValue
        girderObj.upHeight = girderUpheight
        girderObj.downHeight = girderDownheight
        objParam1.Add(girderObj)
        objParam2.Add(girderObj)
        objParam3.Add(girderObj)
        '记录柱子的实体，用于判断梁梁搭接的遮挡情况
        If poleObjs Is Nothing Then
            ReDim poleObjs(0)
        Else
            ReDim Preserve poleObjs(poleObjs.Length)
        End If
        poleObjs(poleObjs.Length - 1) = girderAreaGraphy


    End Sub
    ''' <summary>
    ''' 获取柱构件只有起点钢筋的粗算需要的参数
    ''' </summary>
    ''' <param name="objParam1"></param>
    ''' <remarks></remarks>
    Private Sub AddGirderParam(girder As Element, girderAreaGraphy As GraphicsBlock, girderUpheight As Double, girderDownheight As Double, _
                               ByRef objParam1 As Collection, ByRef poleObjs() As GraphicsBlock)

        ' The overload with one collection plus an array differs from the first overload only in
        ' also appending the girder graphic to poleObjs.
        If objParam1 Is Nothing Then objParam1 = New Collection

        '记录柱墙相关的面积
        Dim girderObj As New OverObjClass
        girderObj.obj = girderAreaGraphy
        girderObj.id = girder.Id.IntegerValue
        girderObj.upHeight = girderUpheight
        girderObj.downHeight = girderDownheight
        objParam1.Add(girderObj)  '只有起点钢筋
        '记录柱子的实体，用于判断梁梁搭接的遮挡情况
        If poleObjs Is Nothing Then
            ReDim poleObjs(0)
        Else
            ReDim Preserve poleObjs(poleObjs.Length)
        End If
        ' After the resize the last index is Length - 1, so the new graphic goes into the slot
        ' just added.
        poleObjs(poleObjs.Length - 1) = girderAreaGraphy

    End Sub

End Class
