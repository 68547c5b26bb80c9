' Computes how much of one wall-crossing element (curQFGirder) is shared with other elements
' crossing the same wall, and writes the per-category totals into a QFGParam. The element's
' footprint is first clipped to the wall, and its elevation range is clamped to the wall's top and
' bottom. Obstructions from five input collections are then turned into footprint-plus-elevation
' records. These records, together with fixed class-name lists, go to GetOverObjWithoutRepeatNew.
' Each piece it returns adds area times vertical overlap to a bucket chosen by its class name. Two
' helpers count how many ends of one height range fall inside another, and read the high and low
' points of a sloped solid's planar faces at a given point.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices

Imports CptLib.DeclareConst

Imports CadLib
Imports Func.SingleFunc

Imports CadLib.CadCoreOperation
Imports CadLib.LayerLibrary
Imports CadLib.GraphicsLibrary
Imports CadLib.PolyCurveLibrary
Imports CadLib.RegionLibrary
Imports CadLib.LineLibrary
Imports GraphicsMathLib

Imports ProjectXmlAndImge

Imports ElevationLib.LevelAreaGraphy

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 求取额外构件工程量(最复杂)
    ''' </summary>
    ''' <param name="curQFGirder"></param>
    ''' <param name="qfgAreaObj"></param>
    ''' <param name="qfgParam"></param>
    ''' <param name="colCrossQFGPoleWall"></param>
    ''' <remarks></remarks>
    Private Sub SubQFGirderVolumn1(wallPly As Double, colCrossQFGC As Collection, colCrossMCD As Collection, colCrossGrider As Collection, _
                                   colGZZMYCParam As Collection, curQFGirder As Element, wallAreaObj As GraphicsBlock, qfgAreaObj As GraphicsBlock, _
                                   ByRef qfgParam As QFGParam, ByRef colCrossQFGPoleWall As Collection, ByRef colCrossQFGPoleWall1 As Collection, ByVal isParalle As Boolean)
        ' The wall's own elevations act as the outer bounds for the element's range further down,
        ' so no shared volume is ever counted above or below the wall.
        Dim qfg_upheight As Double = Me.upheight '墙体构件的顶部标高
        Dim qfg_downheight As Double = Me.downHeight  '墙体构件的底部标高

        Dim qfgCVolumn As Double = 0 '穿方柱的体积
        Dim qfgQWallVolumn As Double = 0 '穿墙构件的体积
        Dim qfgFLVolumn As Double =0 '穿附墙柱的体积
        Dim qfgGLVolumn As Double=0
        Dim qfgCTVolumn As Double = 0 '  穿抽筋线的体积
        Dim qfgGriderVolumn As Double = 0 '穿主梁的体积
        Dim qfgPoleVolumn As Double = 0 '穿柱的体积
        Dim qfgCBVolumn As Double = 0 '穿砌筑的体积
        ' The work runs only when at least one candidate collection is non-empty. When all are
        ' empty, the fields of qfgParam are left as the caller passed them, not reset to zero.
        If (Not colCrossQFGC Is Nothing AndAlso colCrossQFGC.Count <> 0) OrElse (Not colCrossGrider Is Nothing AndAlso colCrossGrider.Count <> 0) OrElse (Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count <> 0) OrElse (Not colGZZMYCParam Is Nothing AndAlso colGZZMYCParam.Count <> 0) _
            OrElse (Not colCrossQFGPoleWall Is Nothing AndAlso colCrossQFGPoleWall.Count <> 0) Then
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            Dim qfgObj As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curQFGirder)
            qfgObj.GetBegEndPoint(pt1, pt2)
            Dim wallAreaObj1 As GraphicsBlock = Nothing
            If isParalle Then
                '当是平行构件时
                Dim wallMidObj As GraphicsBlock = GetWallMidlineObj(Me.curEle)
                Dim wApt1 As New PointDouble
                Dim wApt2 As New PointDouble
                wallMidObj.GetBegEndPoint(wApt1, wApt2) '获取墙的起终点

                ' For a parallel element, its line is shifted by its distance to the wall midline
                ' so that it lies on the midline. The span the two lines share is then thickened
                ' by half the wall thickness on each side. For example, a 200 wall gives a strip
                ' reaching 100 to each side, covering only the length where both run together.
                Dim moveDis As Double = GetTowObjDist(qfgObj, wallMidObj)
                Dim moveObj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(qfgObj, moveDis, wApt1)

                Dim crosspartObj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(wallMidObj, moveObj)
                wallAreaObj1 = GetAreaObj(crosspartObj, wallPly / 2) '获取相交的部分
            Else
                '当是垂直构件时
                Dim tmpWallObjs() As GraphicsBlock = Nothing
                ' For a perpendicular element, its area is overlaid with the wall area, and only
                ' the first resulting polygon is used as the clipped region.
                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, qfgAreaObj, wallAreaObj, tmpWallObjs)
                If Not tmpWallObjs Is Nothing AndAlso tmpWallObjs.Length > 0 Then wallAreaObj1 = tmpWallObjs(0)
            End If
            ' With no plan overlap there is nothing to share, so the method returns before
            ' touching qfgParam.
            If wallAreaObj1 Is Nothing Then Exit Sub
            Dim upHt As Integer = 0, downHt As Integer = 0
            ' The bottom is filled first and the top second. Clamping gives the intersection with
            ' the wall range: an element at 0..3500 in a wall at 100..3000 becomes 100..3000.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curQFGirder, downHt, upHt)
            If downHt < qfg_downheight Then
                downHt = qfg_downheight
            End If
            If upHt > qfg_upheight Then
                upHt = qfg_upheight
            End If

            Dim qfgUpheight As Integer = 0
            Dim qfgDownheight As Integer = 0
            ' The top value from GetGriderHeight is used below to decide which of two elements
            ' crossing each other counts the overlap.
            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curQFGirder, qfgUpheight, qfgDownheight, m_app)

            Dim tmpCollect As New Collection

            Dim tmpJud As New Judgement
            If Not colCrossQFGC Is Nothing AndAlso colCrossQFGC.Count > 0 Then


                ' Only curve-located elements that are not walls and carry one of four class names
                ' are considered, and the element never meets itself.
                For Each tmpEle As Element In colCrossQFGC
                    If curQFGirder.Id.IntegerValue = tmpEle.Id.IntegerValue Then Continue For
                    If tmpEle.Location Is Nothing Then Continue For
                    If Not tmpEle.Location Is Nothing Then
                        If Not TypeOf tmpEle.Location Is LocationCurve Then Continue For
                    End If
                    If TypeOf tmpEle Is Wall Then Continue For
                    Dim tmpClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(tmpEle, m_doc, "")
                    Dim bottomHeight As Integer = 0 '临时的底部
                    Dim topHeight As Integer = 0 '临时的顶部
                    If tmpClassName = "抹灰" OrElse tmpClassName = "阳角" OrElse tmpClassName = "阴角" OrElse tmpClassName = "钢骨混凝土" Then
                        Dim tmpQFGObj As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, tmpEle)
                        Dim pt11 As New PointDouble
                        Dim pt22 As New PointDouble
                        tmpQFGObj.GetBegEndPoint(pt11, pt22) '获取第一个主梁构件的起终点


                        Dim tmpGriderUDHeight As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, tmpEle, tmpGriderUDHeight, 0, m_app)
                        ' A candidate is kept only if its top is higher than the current
                        ' element's, or equally high with a smaller Id. So for any pair, only one
                        ' side counts the other, and the shared volume is not booked twice when
                        ' the caller runs this for every element.
                        If qfgUpheight > tmpGriderUDHeight Then Continue For
                        If qfgUpheight = tmpGriderUDHeight Then
                            If curQFGirder.Id.IntegerValue <= tmpEle.Id.IntegerValue Then
                                Continue For
                            End If
                        End If
                        Dim tmpUpheight As Integer = 0
                        Dim tmpBottomheight As Integer = 0
                        Dim crossLen As Integer = 0
                        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tmpEle, tmpBottomheight, tmpUpheight)
                        ' IsCross decides whether the clamped range of the current element
                        ' overlaps the candidate's range, and returns the overlap in crossLen.
                        If IsCross(upHt, downHt, tmpUpheight, tmpBottomheight, crossLen) = False Then Continue For
                        If tmpJud.IsSlantCurve(tmpEle) Then
                            crossLen = qfgUpheight
                        End If
                        Dim tmpAreaObj As GraphicsBlock = ConstructGirderAreaObj(tmpEle)
                        ' The candidate's own area must touch the clipped region, not just the
                        ' wall as a whole.
                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(wallAreaObj1, tmpAreaObj) = True Then
                            Dim tmpW As New LevelAreaGraphy
                            tmpW.areaGraphy = tmpAreaObj
                            tmpW.upheight = tmpUpheight
                            tmpW.downheight = tmpBottomheight
                            tmpW.elem = tmpEle
                            tmpCollect.Add(tmpW)

                            ' Accepted candidates are also handed back to the caller through
                            ' colCrossQFGPoleWall1, as OverObjClass records.
                            colCrossQFGPoleWall1.Add(tmpW.ToOverObjClass)
                        End If
                    End If

                Next
            End If
            '****************上述添加柱之间的关系,为求取柱与柱之间的交集***********************

            If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then

                ' Doors and windows are resolved to their host wall through the FamilyInstance
                ' host. Openings whose host is not a Wall are skipped.
                For Each tmpMCD As Element In colCrossMCD
                    Dim wEle As Wall = Nothing '墙构件
                    Dim wPly As Double = 0 '墙的厚度
                    '如果是门窗构件,找到他的宿墙
                    If TypeOf tmpMCD Is FamilyInstance Then
                        wEle = CType((CType(tmpMCD, FamilyInstance)).Host, Wall)
                        '如果是洞口
                    ElseIf TypeOf (tmpMCD) Is Opening Then
                        If Not (TryCast((TryCast(tmpMCD, Opening)).Host, Wall)) Is Nothing Then
                            wEle = TryCast((TryCast(tmpMCD, Opening)).Host, Wall)
                        Else
                            Continue For
                        End If
                    End If

                    Dim MidObjw As GraphicsBlock = BaseGraphy.GetWallMidlineObj(wEle)
                    Dim wAreaObj As GraphicsBlock
                    wPly = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wEle)
                    ' The strip for an opening uses the thickness of its own host wall, which can
                    ' differ from wallPly of the current wall.
                    wAreaObj = BaseGraphy.GetAreaObj(MidObjw, wPly / 2)

                    ' Each LevelLineGraphy pairs a line with an elevation range. Every range that
                    ' overlaps the element becomes its own strip, so one opening can add several
                    ' records.
                    Dim resultDictOfQla As Collection = BaseGraphy.ConstructMLCLocation(PubModule.m_doc, tmpMCD)
                    For Each itemq In resultDictOfQla

                        Dim tmpQLAF As LevelLineGraphy = itemq
                        Dim upHeightOfQla As Double = tmpQLAF.upheight
                        Dim downHeightOfQla As Double = tmpQLAF.downheight
                        Dim crossLen As Integer = 0
                        If IsCross(upHt, downHt, upHeightOfQla, downHeightOfQla, crossLen) = False Then Continue For
                        '再把保留标高范围的厚度填充到中线框上形成第二区域框
                        Dim tmpAreaObj As GraphicsBlock = BaseGraphy.GetAreaObj(tmpQLAF.lineGraphy, wPly / 2) '新的区域框
                        '再对墙区域直线框结合梁区域直线框进行取交集
                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(wallAreaObj1, tmpAreaObj) = True Then
                            Dim tmpW As New LevelAreaGraphy
                            tmpW.areaGraphy = tmpAreaObj
                            tmpW.upheight = upHeightOfQla
                            tmpW.downheight = downHeightOfQla
                            tmpW.elem = tmpMCD
                            tmpCollect.Add(tmpW)
                        End If
                    Next
                Next
            End If

            ' Only main girders count here, and they are added on elevation overlap alone, with no
            ' plan test against the clipped region at this step.
            If Not colCrossGrider Is Nothing AndAlso colCrossGrider.Count <> 0 Then
                For Each tmpG As Element In colCrossGrider
                    If tmpJud.IsMainGirder(m_doc, tmpG) = False Then Continue For
                    Dim tmpUpheight As Integer = 0
                    Dim tmpBottomheight As Integer = 0
                    Dim crossLen As Integer = 0
                    ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, tmpG, tmpBottomheight, tmpUpheight)
                    If IsCross(upHt, downHt, tmpUpheight, tmpBottomheight, crossLen) = False Then Continue For
                    Dim tmpAreaObj As GraphicsBlock = ConstructGirderAreaObj(tmpG)
                    Dim tmpW As New LevelAreaGraphy
                    tmpW.areaGraphy = tmpAreaObj
                    tmpW.upheight = tmpUpheight
                    tmpW.downheight = tmpBottomheight
                    tmpW.elem = tmpG
                    tmpCollect.Add(tmpW)
                Next
            End If

            '***********计算墙中构件成组组合生成的遮挡物
            If Not colGZZMYCParam Is Nothing AndAlso colGZZMYCParam.Count > 0 Then
                ' Pre-grouped records are copied as they are, filtered only by elevation overlap.
                For Each tmpGrp As LevelAreaGraphy In colGZZMYCParam
                    Dim crosslen As Integer = 0
                    If IsCross(upHt, downHt, tmpGrp.upheight, tmpGrp.downheight, crosslen) = True Then
                        Dim tmpW As New LevelAreaGraphy
                        tmpW.areaGraphy = tmpGrp.areaGraphy
                        tmpW.upheight = tmpGrp.upheight
                        tmpW.downheight = tmpGrp.downheight
                        tmpW.elem = tmpGrp.elem
                        tmpCollect.Add(tmpW)
                    End If
                Next
            End If

            If Not colCrossQFGPoleWall Is Nothing AndAlso colCrossQFGPoleWall.Count > 0 Then

                For Each tmpW As CptLib.OverObjClass In colCrossQFGPoleWall
                    Dim tmpOverObj As New LevelAreaGraphy
                    ' The caller's records are tested only by overlapping bounding rectangles
                    ' (DblMbr), which is coarser than the polygon test used above.
                    If GraphicsMathLib.OverlayClass.IsMbrOver(wallAreaObj1.DblMbr, tmpW.obj.DblMbr) = True Then
                        tmpOverObj.areaGraphy = tmpW.obj
                        tmpOverObj.upheight = tmpW.upHeight
                        tmpOverObj.downheight = tmpW.downHeight
                        ' The element is looked up again from the stored integer id, so a record
                        ' whose id is not in the document yields Nothing here.
                        tmpOverObj.elem = PubModule.m_doc.GetElement(New ElementId(tmpW.id))
                        tmpCollect.Add(tmpOverObj)
                    End If
                Next
            End If
            '**************计算砌体部分的工程量***********************************************************
            Dim neworderQC As New Collection '新构件 的砌体
            ' Each name is added with itself as key. Adding the same key twice to a VB Collection
            ' raises an error, so each list must stay free of duplicates.
            neworderQC.Add("柱保护膜", "柱保护膜")
            neworderQC.Add("安装包柱角", "安装包柱角")
            neworderQC.Add("包柱角拆除", "包柱角拆除")
            Dim neworderQLA As New Collection '新构件1
            neworderQLA.Add("钢骨混凝土", "钢骨混凝土")
            neworderQLA.Add("钢筋混凝土圈梁", "钢筋混凝土圈梁")
            neworderQLA.Add("钢筋", "钢筋")
            neworderQLA.Add("混凝土", "混凝土")
            Dim orderGrider As New Collection '主梁顺序
            orderGrider.Add("砖体", "砖体")
            orderGrider.Add("水泥", "水泥")
            orderGrider.Add("搅拌剂", "搅拌剂")
            orderGrider.Add("陶粒", "陶粒")
            orderGrider.Add("煤渣", "煤渣")

            Dim orderPole As New Collection '柱排序
            orderPole.Add("正立面模板面积(m2)", "正立面模板面积(m2)")

            Dim orderWall As New Collection '墙排序
            orderWall.Add("抹灰", "抹灰")
            orderWall.Add("阳角", "阳角")
            orderWall.Add("阴角", "阴角")
            orderWall.Add("钢骨混凝土", "钢骨混凝土")

            ' This record stands for the clipped region of the current element, with its clamped
            ' elevations, and is passed alongside the obstruction records.
            Dim wallCon As New CptLib.OverObjClass
            wallCon.obj = wallAreaObj1
            wallCon.upHeight = upHt
            wallCon.downHeight = downHt
            wallCon.id = curQFGirder.Id.IntegerValue
            Dim tmpOverObjOfWall As New Collection
            ' Every collected record is converted to an OverObjClass; elem must be set on each
            ' one, because its Id is read here.
            For Each tmpLevelAreaG As LevelAreaGraphy In tmpCollect
                Dim newLevelAreaG As New CptLib.OverObjClass
                newLevelAreaG.obj = tmpLevelAreaG.areaGraphy
                newLevelAreaG.upHeight = tmpLevelAreaG.upheight
                newLevelAreaG.downHeight = tmpLevelAreaG.downheight
                newLevelAreaG.id = tmpLevelAreaG.elem.Id.IntegerValue
                tmpOverObjOfWall.Add(newLevelAreaG)
            Next
            Dim tmpResultColOfOverlay As Collection = Nothing
            ' The result list comes back through the last ByRef argument and stays Nothing if the
            ' call fills nothing.
            Call GetOverObjWithoutRepeatNew(wallCon, neworderQC, neworderQLA, orderGrider, orderPole, orderWall, tmpOverObjOfWall, tmpResultColOfOverlay)

            If Not tmpResultColOfOverlay Is Nothing AndAlso tmpResultColOfOverlay.Count > 0 Then
                For Each tmpObj As CptLib.OverObjClass In tmpResultColOfOverlay

                    If IsDBNull(tmpObj.id) Then Continue For
                    Dim crossLen As Integer = 0
                    ' Overlap is checked again on each returned piece, because its elevations can
                    ' differ from those collected. crossLen is the height multiplied into the
                    ' area.
                    If IsCross(upHt, downHt, tmpObj.upHeight, tmpObj.downHeight, crossLen) = False Then Continue For
                    Dim tmpClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(tmpObj.id)), m_doc, "")
                    If tmpClassName = "" Then Continue For
                    ' A piece with area 0.04 and crossLen 500 adds 20 to its bucket. Class names
                    ' not listed in any case add nothing.
                    Select Case tmpClassName
                        Case "抹灰"
                            qfgCVolumn += tmpObj.obj.CalcArea * crossLen
                        Case "阳角"
                            qfgFLVolumn += tmpObj.obj.CalcArea * crossLen
                        Case "钢筋", "混凝土"
                            qfgQWallVolumn += tmpObj.obj.CalcArea * crossLen
                        Case "阴角"
                            qfgGLVolumn += tmpObj.obj.CalcArea * crossLen
                        Case "钢骨混凝土"
                            qfgCTVolumn += tmpObj.obj.CalcArea * crossLen
                        Case "砌体", "水泥自流浆", "墙竖向龙骨间距"
                            qfgCBVolumn += tmpObj.obj.CalcArea * crossLen
                        Case "陶粒", "砖体", "水泥", "搅拌剂"
                            qfgGriderVolumn += tmpObj.obj.CalcArea * crossLen
                        Case "正立面模板面积(m2)", "柱保护膜", "安装包柱角"
                            qfgPoleVolumn += tmpObj.obj.CalcArea * crossLen
                    End Select
                Next
            End If
            ' Field names differ from the local names: the "抹灰" total goes to QLCrossVol, and the
            ' total of the masonry-like names goes to MCDCrossVol.
            qfgParam.QLCrossVol = qfgCVolumn
            qfgParam.QWallCrossVol = qfgQWallVolumn
            qfgParam.FLCrossVol = qfgFLVolumn
            qfgParam.GLCrossVol = qfgGLVolumn
            qfgParam.GriderCrossVol = qfgGriderVolumn
            qfgParam.PoleCrossVol = qfgPoleVolumn
            qfgParam.MCDCrossVol = qfgCBVolumn
            qfgParam.CTCrossVol = qfgCTVolumn
        End If
    End Sub

    ''' <summary>
    ''' Counts how many ends of range 1 lie within range 2: the top must be strictly below top2 and
    ''' at or above bottom2; the bottom must be at or below top2 and strictly above bottom2. For
    ''' 100..300 against 0..200, only the bottom counts, so the result is 1 with isUp False. When
    ''' both ends count, isUp ends False, because the second test writes last. When neither counts,
    ''' isUp is left as it was.
    ''' </summary>
    Private Function GetCount(upheight1 As Integer, downHeight1 As Integer, upheight2 As Integer, downHeight2 As Integer, ByRef isUp As Boolean) As Integer
        Dim num As Integer = 0
        If upheight1 < upheight2 AndAlso upheight1 >= downHeight2 Then
            num += 1
            isUp = True
        End If
        If downHeight1 <= upheight2 AndAlso downHeight1 > downHeight2 Then
            num += 1
            isUp = False
        End If
        Return num
    End Function

    ''' <summary>
    ''' 当GSW为倾斜或斜坡时,获取GSW的最高点和最低点
    ''' </summary>
    ''' <param name="wallSolid"></param>
    ''' <param name="line"></param>
    ''' <param name="gswUpheight"></param>
    ''' <param name="gswDownheight"></param>
    ''' <remarks></remarks>
    Private Sub GetGSWUpDownHeight(wallSolid As Solid, line As Line, ByRef gswUpheight As Double, ByRef gswDownheight As Double)
        ' Integer extremes stored in Doubles mark that no face has been measured yet.
        Dim tmpUpheight As Double = Integer.MinValue
        Dim tmpdownheight As Double = Integer.MaxValue
        ' All heights are taken at the XY of the line's first end point.
        Dim pt As XYZ = line.GetEndPoint(0)
        For Each curFace As Face In wallSolid.Faces
            ' Faces whose normal, sampled at the middle of the face's UV range, is within 0.01 of
            ' perpendicular to the line direction are ignored. Only planar faces of the rest are
            ' measured.
            If Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).DotProduct(line.Direction)) < 0.01 Then
            Else
                If TypeOf curFace Is PlanarFace Then
                    Dim pFace As PlanarFace = curFace
                    ' Height of the face's plane above the point, from the plane equation. For a
                    ' horizontal face (normal 0,0,1) it reduces to the origin's Z, and multiplying
                    ' by 304.8 turns feet into millimetres.
                    Dim curValue As Double = pFace.Origin.Z - (pFace.FaceNormal.X * (pt.X - pFace.Origin.X) + pFace.FaceNormal.Y * (pt.Y - pFace.Origin.Y)) / pFace.FaceNormal.Z
                    If curValue * 304.8 > tmpUpheight Then
                        tmpUpheight = curValue * 304.8
                    End If
                    If curValue * 304.8 < tmpdownheight Then
                        tmpdownheight = curValue * 304.8
                    End If
                End If
            End If
        Next
        ' If no face was measured, the wall's own elevations are used instead of the sentinels.
        If tmpUpheight = Integer.MinValue Then '如果无效,维持原来的值

            tmpUpheight = Me.upheight
        End If
        If tmpdownheight = Integer.MaxValue Then '如果无效,维持原来的值

            tmpdownheight = Me.downHeight
        End If
        ' The ByRef values only ever narrow: the top can drop and the bottom can rise. The
        ' caller's starting values therefore act as bounds on the result.
        If gswUpheight > tmpUpheight Then

            gswUpheight = tmpUpheight
        End If
        If gswDownheight < tmpdownheight Then

            gswDownheight = tmpdownheight
        End If
    End Sub
End Class
