' Computes plan lengths and elevation-weighted areas for one girder element from the way its side
' lines, midline and outline meet crossing elements. Each segment where a girder line overlays
' another element's plan shape is measured with CalcLen and multiplied by how far the two
' elevation ranges overlap, as reported by IsCross. CalcModulePoleArea and SubstractTWallLen both
' add OverObjClass records (graphic, id, up and down height) to a caller-supplied objParam
' collection. SubstractTWallLen then reads every record in that collection, including earlier
' ones, when it measures along the midline. Several steps pass flat collections in groups of four
' consecutive items: segment graphic, up height, down height, element id.
Imports System.Math
Imports Func
Imports Autodesk.Revit.DB
Imports ElevationLib

Imports GraphicsMathLib
Imports CptLib
Imports CadLib
Imports System.Windows.Forms
Imports ComponentLib
Imports ProDataClass = ElevationLib.MemoryProperDataClass
Imports SqlDB
Imports CadTools
Imports ComponentProper

Partial Public Class LBQHJDClass
    Inherits BaseGraphy

#Region "计算模块面积"
    '上沿 下沿都是分层高度
    Private Function CalcModulePoleArea(ByVal elem As Element,
                                       ByVal girderAreaGraphy As GraphicsBlock,
                                   ByVal sideLineGraphys() As GraphicsBlock,
                                   ByVal colCrossKQZ As Collection,
                                   ByRef poleArea3 As Double,
                                   ByRef poleArea4 As Double,
                                   ByRef PoleObj() As GraphicsBlock,
                                   ByRef objParam As Collection) As Double

        ' Only the side-line overlap area goes into the return value. poleArea3 and poleArea4 get
        ' the same side-line terms plus the pole plan areas from step 4. They are added to and
        ' never reset, so the caller must initialise them.
        Dim poleArea As Double = 0.0
        ' With no crossing elements the method returns before reading any heights, and the ByRef
        ' outputs stay untouched.
        If colCrossKQZ Is Nothing OrElse colCrossKQZ.Count = 0 Then Return 0

        '1,根据边线获取梁的上沿 下沿高度 只用到下沿高度
        Dim uheight As Integer = 0
        Dim downheight As Integer = 0
        ' The girder's elevation range comes back as integers, lower bound first. Both IsCross
        ' calls below test pole ranges against it.
        ProDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, downheight, uheight)

        Dim girderDownheight As Double = 0.0
        Dim girderUpHeight As Double = 0.0
        ' girderDownheight serves only as the cap on a pole's counted height and as the threshold
        ' that doubles a plan area into poleArea4.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, elem, girderDownheight, girderUpHeight, m_app)

        ' Index 0 is taken as the left side line and index 1 as the right. Fewer than two lines
        ' returns 0 after the height lookups.
        If sideLineGraphys Is Nothing OrElse sideLineGraphys.Length < 2 Then Return 0

        Dim sideLine_left As GraphicsBlock = sideLineGraphys(0)
        Dim sideLine_right As GraphicsBlock = sideLineGraphys(1)


        '3----------------构件
        Dim overObjs() As GraphicsBlock = Nothing
        Dim PoleObjParam As New Collection
        Dim objHeight As Double

        Dim objuHeight As Integer
        Dim objdHeight As Integer

        ' Each crossing element contributes an area of (overlay length on the left line + overlay
        ' length on the right line) × vertical overlap. For example, 300 + 300 with an overlap of
        ' 500 adds 300000.
        For Each item As Element In colCrossKQZ
            objuHeight = 0
            objdHeight = 0
            '3.1获取构件的上沿 下沿
            ProDataClass.GetPoleAbsoluteUDHeight(m_doc, item, objuHeight, objdHeight)

            '3.2计算构件与边线的相交长度 扣减构件
            objHeight = 0.0

            ' IsCross decides whether the pole's range meets the girder's range and writes the
            ' overlapping height into objHeight. Elements that don't meet are skipped entirely and
            ' are never recorded in PoleObj or objParam.
            If IsCross(objuHeight, objdHeight, uheight, downheight, objHeight) Then
                ' The counted height is capped at girderDownheight. An overlap of 800 against a
                ' girderDownheight of 600 counts as 600.
                If objHeight > girderDownheight Then objHeight = girderDownheight

                Dim PoleAreaGraphy As GraphicsBlock = Nothing
                ' Elements that yield no plan graphic are skipped and never recorded.
                ProDataClass.GetComponentAreaGraphy(m_doc, m_app, item, PoleAreaGraphy)

                If Not PoleAreaGraphy Is Nothing Then
                    '3.2.1求梁左侧边与构件的相交的线
                    OverlayClass.GetOverObj1Graphy(CadObj, sideLine_left, PoleAreaGraphy, overObjs)

                    Dim overLen1 As Double = 0.0
                    If Not overObjs Is Nothing Then
                        For Each gObj As GraphicsBlock In overObjs
                            ' An overlay may come back as several pieces, and their lengths are
                            ' summed before the single multiplication by height.
                            overLen1 = overLen1 + gObj.CalcLen
                        Next
                        'poleArea3 poleArea4 计算墙面积
                        poleArea = poleArea + overLen1 * objHeight
                        poleArea3 = poleArea3 + overLen1 * objHeight
                        poleArea4 = poleArea4 + overLen1 * objHeight
                    End If
                    '3.2.2求梁右侧边与构件的相交的线
                    OverlayClass.GetOverObj1Graphy(CadObj, sideLine_right, PoleAreaGraphy, overObjs)

                    Dim overLen2 As Double = 0.0
                    If Not overObjs Is Nothing Then
                        For Each gObj As GraphicsBlock In overObjs
                            overLen2 = overLen2 + gObj.CalcLen
                        Next
                        'poleArea3 poleArea4 计算墙面积
                        poleArea = poleArea + overLen2 * objHeight
                        poleArea3 = poleArea3 + overLen2 * objHeight
                        poleArea4 = poleArea4 + overLen2 * objHeight
                    End If
                    ' PoleObj grows by one slot per recorded element, even when neither side line
                    ' overlays it, so it also holds non-touching outlines.
                    If PoleObj Is Nothing Then
                        ReDim PoleObj(0)
                    Else
                        ReDim Preserve PoleObj(PoleObj.Length)
                    End If
                    ' The array is ByRef and may already hold entries from the caller, so the new
                    ' outline is written to the last slot rather than index 0.
                    PoleObj(PoleObj.Length - 1) = PoleAreaGraphy


                    '2个集合 PoleObjParam 和 objParam
                    Dim poleParam As New CptLib.OverObjClass
                    poleParam.obj = PoleAreaGraphy
                    poleParam.id = item.Id.IntegerValue
                    poleParam.upHeight = objuHeight
                    poleParam.downHeight = objdHeight

                    ' The same record goes into two collections. PoleObjParam is local and feeds
                    ' step 4, while objParam travels back to the caller, where SubstractTWallLen
                    ' may read it.
                    PoleObjParam.Add(poleParam)
                    objParam.Add(poleParam)
                End If
            End If
        Next
        '4，根据梁边线计算入墙面积
        If PoleObjParam.Count > 0 Then
            '4.1根据高度求出构件组内直接相交的相交对象
            Dim curOverParam As New OverObjClass
            curOverParam.obj = girderAreaGraphy
            ' The girder record takes its id from curEle, not from the elem parameter, and its
            ' heights come from the integer range read at the top.
            curOverParam.id = curEle.Id.IntegerValue
            curOverParam.upHeight = uheight
            curOverParam.downHeight = downheight
            Dim colCurOverObj As Collection = Nothing
            ' GetOverObjs fills colCurOverObj with the pole records it finds intersecting the
            ' girder record. Only those records add plan area below.
            GetOverObjs(curOverParam, PoleObjParam, colCurOverObj)


            If Not colCurOverObj Is Nothing AndAlso colCurOverObj.Count > 0 Then
                For i As Integer = 1 To colCurOverObj.Count
                    Dim tempParam As OverObjClass = colCurOverObj(i)
                    ' Each intersecting pole's full plan area goes into poleArea3 once, whatever
                    ' its height.
                    poleArea3 = poleArea3 + tempParam.obj.CalcArea

                    Dim tempObjHeight As Double = 0.0
                    IsCross(tempParam.upHeight, tempParam.downHeight, uheight, downheight, tempObjHeight)
                    ' The pole counts twice in poleArea4 when its overlap reaches the girder
                    ' depth, with a tolerance of 1. With girderDownheight 600, an overlap of 599.5
                    ' doubles, but 598 counts once.
                    If tempObjHeight >= girderDownheight OrElse
                        Math.Abs(tempObjHeight - girderDownheight) < 1 Then
                        poleArea4 = poleArea4 + tempParam.obj.CalcArea * 2
                    Else
                        poleArea4 = poleArea4 + tempParam.obj.CalcArea

                    End If

                Next
            End If
        End If
        ' The step-4 plan areas are excluded from the return value, which holds only side-line
        ' areas.
        Return poleArea

    End Function
#End Region

#Region "扣减围墙 根据围墙与支座的交点 求相离最远点"
    Public Sub SubstractTWallLen(ByVal GriderMidLine As GraphicsBlock, ByVal width As Double,
                                 ByVal colCrossTwall As Collection, ByRef TWallLen As Integer, ByRef Poleobjs() As GraphicsBlock,
                                 ByVal objParam As Collection)

        ' objParam is passed ByVal, so a collection created here is local and the caller never
        ' sees the wall records added to it.
        If objParam Is Nothing Then
            objParam = New Collection

        End If
        ' TWallLen is reset before the early exit, so "no crossing walls" reports 0.
        TWallLen = 0

        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then Exit Sub

        'a,获取梁中线的上沿 下沿高度
        Dim uheight As Integer = 0
        Dim dHeight As Integer = 0

        ' Only the girder's integer elevation range is read here. It gates which walls are
        ' considered at all.
        ProDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, dHeight, uheight)


        '第一步先求剪力墙的长度
        '墙与梁的交点
        '求属于墙的线
        For Each item As Element In colCrossTwall
            Dim upHeight As Integer = 0
            Dim dHeight_1 As Integer = 0

            '剪力墙的标高
            ProDataClass.GetWallAbsoluteUDHeight(m_doc, item, dHeight_1, upHeight)

            '没有相交
            If IsCross(uheight, dHeight, dHeight_1, upHeight, 0) = False Then
                Continue For
            End If
            Dim wallMidObj As GraphicsBlock = Nothing
            wallMidObj = GetWallMidlineObj(item)

            If wallMidObj Is Nothing Then Continue For

            ' A wall parallel to the girder is kept only if IsAnGirder accepts it, given the wall
            ' thickness and the girder width truncated by CInt. A wall that is not parallel is
            ' always kept.
            If LayerObjectClass.IsParallelObj(GriderMidLine, wallMidObj) Then
                Dim iply As Integer = ProDataClass.GetWallPlyByType(m_doc, item)
                If IsAnGirder(wallMidObj, iply, GriderMidLine, CInt(width)) = False Then
                    Continue For
                End If
            End If
            Dim wallObj As GraphicsBlock = GetWallGraphy(item)

            '绘制构建轮廓
            If Poleobjs Is Nothing Then
                ReDim Poleobjs(0)
            Else
                ' Same grow-by-one append as in CalcModulePoleArea. A wall outline can appear
                ' alongside pole outlines already in the array.
                ReDim Preserve Poleobjs(Poleobjs.Length)
            End If
            Poleobjs(Poleobjs.Length - 1) = wallObj


            Dim WalObj As New OverObjClass
            WalObj.obj = wallObj
            WalObj.id = item.Id.IntegerValue
            ' The two heights are stored in the order GetWallAbsoluteUDHeight returned them. The
            ' groups built below carry them unchanged into orderObjs.
            WalObj.upHeight = dHeight_1
            WalObj.downHeight = upHeight
            objParam.Add(WalObj)

        Next
        '第二步 判断这些墙是否相邻，将相邻的墙同层的线等信息记录到集合中
        Dim colOrderObjs As New Collection
        '遍历所有属于墙的线 组成集合 用于排序

        If Not objParam Is Nothing AndAlso objParam.Count > 0 Then
            ' This loop reads every record in objParam, not just the walls added above. Pole
            ' records from CalcModulePoleArea are therefore measured too when the same collection
            ' is passed in.
            For Each obj As OverObjClass In objParam
                ' Records with id 0 or no graphic add nothing to the midline ordering.
                If Not IsDBNull(obj.id) AndAlso obj.id <> 0 Then
                    If Not obj.obj Is Nothing Then
                        Dim overObjGraphys() As GraphicsBlock = Nothing
                        OverlayClass.GetOverObj1Graphy(CadObj, GriderMidLine, obj.obj, overObjGraphys)
                        If Not overObjGraphys Is Nothing Then
                            For Each gObj As GraphicsBlock In overObjGraphys

                                ' Each midline overlay piece becomes a group of four entries:
                                ' segment, up height, down height, id. The ordering call and the
                                ' Step 4 loop below both depend on this layout.
                                colOrderObjs.Add(gObj)
                                colOrderObjs.Add(obj.upHeight)
                                colOrderObjs.Add(obj.downHeight)
                                colOrderObjs.Add(obj.id)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        Dim orderObjs As Collection = Nothing

        '根据梁中心线的方向按距离排序
        GetOrderObjParamByPole(GriderMidLine, colOrderObjs, orderObjs)

        '第三步 计算这些墙延长到梁上的长度
        If orderObjs Is Nothing OrElse orderObjs.Count = 0 Then Exit Sub
        ' The ordering is used only to walk the groups. TWallLen is a plain sum and does not
        ' depend on the order.
        If Not orderObjs Is Nothing AndAlso orderObjs.Count > 0 Then
            For i As Integer = 1 To orderObjs.Count Step 4
                If Not IsDBNull(orderObjs(i + 3)) Then
                    If Not orderObjs(i + 3) = 0 Then
                        '用点来找大集合中的自己

                        Dim uniName As String = ProDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(orderObjs(i + 3)))), m_doc, FormulaConst.DictModuleHeightLengthName)

                        ' Segments belonging to any of these six class names add no length. Every
                        ' other recognised element adds its overlay length.
                        If uniName <> FormulaConst.LQBMSL _
                            AndAlso uniName <> FormulaConst.LjssSDC _
                            AndAlso uniName <> FormulaConst.LBQSDC _
                            AndAlso uniName <> FormulaConst.LQFJXL _
                            AndAlso uniName <> FormulaConst.LQFSDC _
                             AndAlso uniName <> FormulaConst.LkcJSL Then
                            ' TWallLen is an Integer, so each addition of a Double length is
                            ' converted back to a whole number. For example, 0 + 1234.6 stores
                            ' 1235.
                            TWallLen = TWallLen + CType(orderObjs(i), GraphicsBlock).CalcLen
                        End If
                    End If
                End If
            Next
        End If

    End Sub
#End Region

#Region "根据实体判断标高和平面的梁"
    ''' <summary>
    ''' 返回值这个模块的面积
    ''' </summary>
    ''' <param name="girder">梁实体</param>
    ''' <param name="girderSideLineObj">梁的边线</param>
    ''' <param name="girderAreaGraphy">梁的面积图形</param>
    ''' <param name="xs">计算规则中的 顶部翻起延伸宽度</param>
    ''' <param name="colCrossFloor">相交楼板集合</param>
    ''' <param name="colCrossStairs">相交梯段板集合</param>
    ''' <param name="poleWallGirderParam">相交柱子/相交墙/相交梁</param>
    ''' <param name="colTYTGParam">与该梁相交的吐油图钉</param>
    ''' <param name="colYXParam">与该梁相交的圆形风口</param>
    ''' <param name="isLL">是否是楼梯</param>
    ''' <param name="stairsArea">返回值 梯段板+平台板 面积</param>
    ''' <param name="tytgArea">返回值 吐油图钉面积</param>
    ''' <param name="yxArea">返回值 圆形风口面积</param>
    ''' <returns>返回值这个模块的面积</returns>
    ''' <remarks></remarks>
    Public Function GetGirderModuleBoardAreaByEntity(ByVal girder As Element,
                                             ByVal girderSideLineObj As GraphicsBlock,
                                             ByVal girderAreaGraphy As GraphicsBlock,
                                             ByVal xs As Double,
                                             ByVal colCrossFloor As Collection,
                                             ByVal colCrossStairs As Collection,
                                             ByVal poleWallGirderParam As Collection,
                                             ByVal colTYTGParam As Collection,
                                             ByVal colYXParam As Collection,
                                             ByVal isLL As Boolean,
                                             ByRef stairsArea As Double,
                                             ByRef tytgArea As Double,
                                             ByRef yxArea As Double
                                             ) As Double
        ' The return value is a net figure. The first pass adds segment length × height for the
        ' qualifying upper-level lines, and the second pass subtracts ZXMCG lines from the lower
        ' set.
        Dim girderArea As Double = 0 '代表顶部翻起面积

        '1 获取梁的上下高程
        Dim girderuHeight As Double = 0
        Dim girderdownHeight As Double = 0
        ' Unlike CalcModulePoleArea, the girder range is read as Double here. IsCross takes it
        ' together with integer element heights.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderdownHeight, girderuHeight)

        '把墙板梁的所有边线都计算出来
        Dim MidLineByDictWallGirder As Collection = New Collection

        ' Each class name is used as both item and key. The collection acts as a lookup set for
        ' GetOrderObjParamWithoutRepeat when it removes overlapping wall/board lines.
        MidLineByDictWallGirder.Add(FormulaConst.LQBMSL, FormulaConst.LQBMSL)
        MidLineByDictWallGirder.Add(FormulaConst.LJScLJiangGY, FormulaConst.LJScLJiangGY)
        MidLineByDictWallGirder.Add(FormulaConst.LJScLJiangGX, FormulaConst.LJScLJiangGX)
        MidLineByDictWallGirder.Add(FormulaConst.LBQSDC, FormulaConst.LBQSDC)
        '圈梁
        MidLineByDictWallGirder.Add(FormulaConst.JCGLQLJ, FormulaConst.JCGLQLJ)
        MidLineByDictWallGirder.Add(FormulaConst.JCGLQZ, FormulaConst.JCGLQZ)
        MidLineByDictWallGirder.Add(FormulaConst.JCGBMXY, FormulaConst.JCGBMXY)
        MidLineByDictWallGirder.Add(FormulaConst.BMHXLJ, FormulaConst.BMHXLJ)
        MidLineByDictWallGirder.Add(FormulaConst.LQFSDC, FormulaConst.LQFSDC)

        Dim MidLineByDictTYJfloor As Collection = New Collection
        MidLineByDictTYJfloor.Add(FormulaConst.ZXMCG, FormulaConst.ZXMCG)

        '一层一层高的分开存放 按距离排序
        Dim colDownOrderMidLines As Collection = Nothing

        ' Besides returning the girder's level lines, GetLevelLineGraphy fills
        ' colDownOrderMidLines. The second pass below depends on that ByRef output.
        Dim girderAreaLine As Collection = GetLevelLineGraphy(girder, False, xs, girderSideLineObj,
                                          girderAreaGraphy,
                                          poleWallGirderParam, colCrossFloor, colCrossStairs, colTYTGParam, colYXParam,
                                          colDownOrderMidLines, isLL)

        '要排序 一层一层排序
        Dim colLineGraphys As Collection = OrderLineGraphysByElevation(girderAreaLine)

        '求模板面积
        If Not colLineGraphys Is Nothing Then
            For Each layObjParam As Collection In colLineGraphys
                '每层的 代表上下同层的
                If layObjParam.Count = 0 Then Continue For

                '从集合中把所有的数据都取出来
                Dim graphyParam As New Collection
                ' Each LevelLineGraphy is flattened into the four-entry group layout expected by
                ' GetOrderObjParamWithoutRepeat.
                For Each ele As LevelLineGraphy In layObjParam
                    graphyParam.Add(ele.lineGraphy)
                    graphyParam.Add(ele.upheight)
                    graphyParam.Add(ele.downheight)
                    graphyParam.Add(ele.elem.Id.IntegerValue)
                Next

                Dim orderParams As Collection = Nothing
                '排序 然后删除一墙一板的重复线

                GetOrderObjParamWithoutRepeat(girderSideLineObj, MidLineByDictWallGirder,
                    MidLineByDictTYJfloor, graphyParam, orderParams)

                If Not orderParams Is Nothing AndAlso
                         orderParams.Count > 0 Then
                    For i As Integer = 1 To orderParams.Count Step 4
                        '不计算自己
                        If Not orderParams.Item(i + 3) = 0 Then

                            Dim uniName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(orderParams.Item(i + 3)))), m_doc, FormulaConst.DictModuleHeightLengthName)

                            ' Only ZXMCG, TYTGJSL, LYXFK or an empty class name count here. Any
                            ' other element contributes nothing in this pass.
                            If uniName = FormulaConst.ZXMCG OrElse uniName = "" _
                                OrElse uniName = FormulaConst.TYTGJSL _
                                OrElse uniName = FormulaConst.LYXFK Then

                                '墙板梁一墙一板计算 所以要分别求出面积 不是求长度
                                Dim coverHeight As Integer = 0
                                ' IsCross writes the vertical overlap into coverHeight, and a
                                ' group whose range misses the girder's range is dropped.
                                If IsCross(girderuHeight, girderdownHeight, CInt(orderParams(i + 1)),
                                           CInt(orderParams(i + 2)), coverHeight) Then

                                    ' A stairs landing goes only to stairsArea, whatever its class
                                    ' name, and is kept out of girderArea.
                                    If TypeOf m_doc.GetElement(New ElementId(CInt(orderParams.Item(i + 3)))) Is Autodesk.Revit.DB.Architecture.StairsLanding Then
                                        stairsArea = stairsArea + CType(orderParams(i), GraphicsBlock).CalcLen * coverHeight
                                    ElseIf uniName = FormulaConst.TYTGJSL Then
                                        ' TYTGJSL segments feed tytgArea only. stairsArea,
                                        ' tytgArea and yxArea are accumulated without a reset, so
                                        ' the caller must initialise them.
                                        tytgArea = tytgArea + CType(orderParams(i), GraphicsBlock).CalcLen * coverHeight
                                    Else
                                        If uniName = FormulaConst.LYXFK Then
                                            ' An LYXFK segment is counted twice: once in yxArea
                                            ' with the overlap height, and again in girderArea
                                            ' through the lines below.
                                            yxArea = yxArea + CType(orderParams(i), GraphicsBlock).CalcLen * coverHeight
                                        End If
                                        ' When the element's own height span exceeds 1000, the
                                        ' overlap is replaced by the board thickness for its type.
                                        ' With heights 3000 and 1500 (span 1500), a 2000-long
                                        ' segment counts 2000 × thickness rather than 2000 ×
                                        ' overlap.
                                        If Abs(orderParams.Item(i + 1) - orderParams.Item(i + 2)) > 1000 Then
                                            coverHeight = CInt(ProDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CInt(orderParams.Item(i + 3))))))
                                        End If

                                        ' ZXMCG, empty-name and LYXFK segments all end up here.
                                        girderArea = girderArea + CType(orderParams(i), GraphicsBlock).CalcLen * coverHeight
                                    End If
                                End If
                            End If
                        End If

                    Next
                End If

            Next
        End If

        '按距离升序排列
        Dim colDownLineGraphys As Collection = OrderLineGraphysByElevation(colDownOrderMidLines)

        '求模板面积
        If Not colDownLineGraphys Is Nothing Then
            For Each layObjParam As Collection In colDownLineGraphys
                '每层的 代表上下同层的
                If layObjParam.Count = 0 Then Continue For

                '从集合中把所有的数据都取出来
                Dim graphyParam As New Collection
                For Each ele As LevelLineGraphy In layObjParam
                    graphyParam.Add(ele.lineGraphy)

                    graphyParam.Add(ele.upheight)
                    graphyParam.Add(ele.downheight)
                    graphyParam.Add(ele.elem.Id.IntegerValue)
                Next

                Dim orderParams As Collection = Nothing
                '排序 然后删除一墙一板的重复线

                GetOrderObjParamWithoutRepeat(girderSideLineObj, MidLineByDictWallGirder,
                                              MidLineByDictTYJfloor, graphyParam, orderParams)

                If Not orderParams Is Nothing AndAlso orderParams.Count > 0 Then
                    For i As Integer = 1 To orderParams.Count Step 4
                        '不计算自己
                        If orderParams.Item(i + 3) = 0 Then Continue For
                        Dim uniName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(
                                                                                            CInt(orderParams.Item(i + 3)))), m_doc, FormulaConst.DictModuleHeightLengthName)
                        ' Only ZXMCG lines take part in this pass.
                        If uniName = FormulaConst.ZXMCG Then

                            '墙板梁一墙一板计算 所以要分别求出面积 不是求长度
                            Dim coverHeight As Integer = 0
                            If IsCross(girderuHeight, girderdownHeight, CInt(orderParams(i + 1)),
                                       CInt(orderParams(i + 2)), coverHeight) Then
                                ' The same rule applies here: a height span over 1000 switches the
                                ' factor to the board thickness.
                                If Abs(orderParams.Item(i + 1) - orderParams.Item(i + 2)) > 1000 Then
                                    coverHeight = CInt(ProDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CInt(orderParams.Item(i + 3))))))
                                End If

                                ' Lower-level ZXMCG lines reduce the total by length × height. The
                                ' return value therefore drops by whatever these lines measure.
                                girderArea = girderArea - CType(orderParams(i), GraphicsBlock).CalcLen * coverHeight
                            End If
                        End If
                    Next
                End If

            Next
        End If

        Return girderArea
    End Function
#End Region


End Class
