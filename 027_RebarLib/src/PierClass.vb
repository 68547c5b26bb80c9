' Calculates reinforcement for one column element. Calc loads shared settings, unions the
' element's solids, finds beams or walls meeting the column end, and builds cutting solids from
' them. It wraps the cut and uncut geometry in SolidParaClass objects, then sends them down a
' rectangular or circular path chosen by the "起步距方式" setting. Along the way, the category and the
' IsPierTowardsUp flag pick end hoops, sloped side bars, spirals or meshes. The fields bhc,
' IsPierTowardsUp, listAimsPg, listSolid and listOriSolid are filled in Calc before any private
' routine reads them, so those routines depend on Calc running first. Each bar ends as a
' CalcNewRebar call, or, for spirals, as a storage module added to the result manager.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports CadLib.CxGraphyDll
Imports CXSolidClass
Imports CxGeometryLib
Imports Func
Imports GraphicsMathLib
Imports GraphicsProcessingClass
Imports RebarEngine
Imports RebarFunc
Imports RebarFunc.DB
Imports RebarLib.ComClass
Imports RebarLib.FormulaListClass
Imports RevitCXConversionLib
Imports RevitGeometryLib
Imports RevitLib
Imports RevitTranCxSolid

''' <summary>
''' 柱配筋计算
''' </summary>
''' <remarks></remarks>
Public Class PierClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Floor level of curEle, found by SetPubValue.
    ''' </summary>
    Private levelEle As Element = Nothing
    ''' <summary>
    ''' Cover distance in millimetres, read by SetPubValue and forced to at least 2. Nearly every
    ''' offset, inset and minimum-span test below is built from it, so SetPubValue must run before
    ''' any of them.
    ''' </summary>
    Private bhc As Integer = 0
    ''' <summary>
    ''' tqd and djjtmjbfl are passed, with kzdj, to the CalcFormulaValue calls that evaluate
    ''' anchorage and hoop-radius formulas.
    ''' </summary>
    Private tqd As String = ""
    Private djjtmjbfl As String = ""
    ''' <summary>
    ''' True means bars anchor upward into supports above the column end; Calc sets it False when
    ''' the "特征类征" value contains "暗". It selects which end face, which support heights and which
    ''' formula branch each later step uses.
    ''' </summary>
    Private IsPierTowardsUp As Boolean = True '判断钢筋朝向
    ''' <summary>
    ''' Set by SetPubValue. A hook is added only when this is True and the bar's category equals
    ''' MustLB.
    ''' </summary>
    Private isHook As Boolean = False '是否弯锚
    ''' <summary>
    ''' Compared with "是" in GetSolidParaClass to choose which of the two cutting solids trims the
    ''' column.
    ''' </summary>
    Private SFABBFG As String = "是" '是否按板边剪切
    ''' <summary>
    ''' Format passed to SetNumericalValueByPrecision when a bar count is derived from a spacing.
    ''' </summary>
    Private calcAccuracy As String = "0.##"

    ''' <summary>
    ''' Supports (beams or walls) found by GetAimsIntersectBoard. Nothing means no usable support,
    ''' and the anchorage, node and coordinate-snapping steps are then skipped.
    ''' </summary>
    Private listAimsPg As List(Of GraphicsClass) = Nothing '交叉相同标高支座数据
    ''' <summary>
    ''' Cutting solids built from the supports. It stays Nothing when Calc finds no qualifying
    ''' support, and GetSolidParaClass then leaves the column solid uncut.
    ''' </summary>
    Private aimsCutting As AimsCuttingParaClass = Nothing '支座切割实体相关数据
    ''' <summary>
    ''' Column solids after cutting, sorted by descending top height; the mesh routines use the
    ''' first entry.
    ''' </summary>
    Private listSolid As New List(Of SolidParaClass) '立柱实体相关数据集
    ''' <summary>
    ''' Uncut column solids; GetBaseBhc and the node routines read the first entry for the original
    ''' top and bottom elevations.
    ''' </summary>
    Private listOriSolid As List(Of SolidParaClass) = Nothing '原始实体相关数据集


    ''' <summary>
    ''' 柱计算
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Calc()
        ' Shared settings (cover, hook flag, cut mode, formula grades) must be loaded first,
        ' because GetEleObj and every later step read them.
        SetPubValue()
        ' Union of the element with pillarSolids gives one solid, whose top and bottom heights are
        ' compared with the supports.
        Dim pillarSolid As Solid = GeometryCalculation.GetUnionSolid(curEle, pillarSolids)
        Dim pillarPg As GraphicsClass = GetEleObj(pillarSolid, bhc)
        ' Without a graphics object nothing is computed, not even the other-steel results at the
        ' end.
        If pillarPg Is Nothing Then Exit Sub
        Dim tzlb As String = GetValueByName("特征类征")
        ' Category names containing "暗" mark columns whose bars run downward; every later branch
        ' keys off this flag.
        If tzlb.Contains("暗") Then
            IsPierTowardsUp = False
        End If

        '获取交叉相同标高支座 2017.9.26
        If GetAimsIntersectBoard(m_doc, curEle, pillarPg, listAimsPg) Then
            Dim aimsLowH As Double = 0
            Dim aimsTopH As Double = 0
            '获取交叉支座的最低标高 及最高标高
            GetAimsTopAndBottomHeight(listAimsPg, IsPierTowardsUp, aimsLowH, aimsTopH)
            Dim bl2 As Boolean = False
            ' The supports count as meeting the column end only if the heights line up. Downward:
            ' the column top must not exceed the support top by 1 or more, and the column bottom
            ' must lie below the support bottom. Upward: the column top must stand more than 1
            ' above the support top, and its bottom may sit at most 1 below the support bottom.
            ' Example upward: column 2000–4000, support 1500–2500 gives 1500 > 1 and 500 > -1, so
            ' the cut is built.
            If Not IsPierTowardsUp Then
                If pillarPg.topHeight - aimsTopH < 1.0 AndAlso pillarPg.lowHeight - aimsLowH < 0 Then
                    bl2 = True
                End If
            Else
                If pillarPg.topHeight - aimsTopH > 1.0 AndAlso pillarPg.lowHeight - aimsLowH > -1.0 Then '添加-1 2017.11.18
                    bl2 = True
                End If
            End If

            If bl2 Then
                '构建用于切割的实体
                aimsCutting = ConStructIntersectSolid(pillarPg, listAimsPg)
            Else  '如果墙体相接的端面并未被交叉柱相交.则认为未与柱子相交 2017.10.30
                ' Clearing the list makes every later support-dependent step behave as if the
                ' column had no supports.
                listAimsPg = Nothing
            End If
        End If


        '提取实体面的边界轮廓
        Dim bFlag As Boolean = False
        ' The element's own solids, unioned, are trimmed by aimsCutting when it exists, while the
        ' uncut pillarSolid keeps the original geometry. Later steps compare the two to find how
        ' much of each end was removed.
        Dim solids As Solid() = RevitGeometryLib.GeometryGraphy.GetSolids(curEle)
        Dim revitSolid As Solid = RevitGeometryLib.GeometryCalculation.GetUnionSolid(curEle, solids)
        listSolid = GetSolidParaClass({revitSolid}, bFlag, aimsCutting)

        listOriSolid = GetSolidParaClass({pillarSolid}, bFlag, Nothing)

        ' Only these four values lead to main-bar calculation; any other value goes straight to
        ' the other-steel results. Both paths use the first, highest-topped entry of each list.
        Dim qbjFs As String = GetValueByName("起步距方式")
        Select Case qbjFs
            Case "矩形", "矩柱边缩进1个箍筋直径+锚固"
                CalcRebarOfRectPier(tzlb, listSolid(0), listOriSolid(0))
            Case "圆形", "圆柱"
                ' 2018.1.31
                CalcRebarOfCirclePier(tzlb, listSolid(0), listOriSolid(0))

        End Select


        '计算其他钢筋信息
        CalcOtherSteelResult(curEle, eleFloor, kzdj, tqd, djjtmjbfl, RebarEngine.RebarProperUtility.GetTypeNameDJ(ClassName))
    End Sub


    ''' <summary>
    ''' 获取调整后的露筋皮跨筋长度。
    ''' </summary>
    ''' <param name="hoopZj"></param>
    ''' <param name="curZj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAdjustSpaceSkinLen(hoopZj As Double, curZj As Double) As Double
        ' With the project's GJSFBR flag on, the offset is the hoop diameter plus half the bar
        ' diameter; hoop 10 and bar 20 give 20. With the flag off the offset is 0. Callers use it
        ' to move the first and last bar of a row inward past the hoop.
        If RebarEngine.PubModule.CalDoc.PrjMgr.GJSFBR Then
            Return hoopZj + curZj / 2
        End If
        Return 0
    End Function

    ''' <summary>
    ''' 获取调整后的 锚固长度。
    ''' </summary>
    ''' <param name="hoopZj"></param>
    ''' <param name="curZj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAdjustExtendSkinLen(hoopZj As Double, curZj As Double, bhc As Double) As Double
        ' Same offset as GetAdjustSpaceSkinLen plus the cover. Cover 25, hoop 10 and bar 20 give
        ' 45 with GJSFBR on, and just 25 with it off. It is the distance a bar end is kept from
        ' the solid's face.
        If RebarEngine.PubModule.CalDoc.PrjMgr.GJSFBR Then
            Return bhc + hoopZj + curZj / 2
        End If
        Return bhc
    End Function


    ''' <summary>
    ''' 计算矩形柱的钢筋
    ''' </summary>
    ''' <param name="gjlb">钢筋类别</param>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <remarks></remarks>
    Private Sub CalcRebarOfRectPier(ByVal gjlb As String, ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass)
        ' Expected values are "弯锚" and "直锚"; any other value makes the first and third branches
        ' place nothing.
        Dim gjxx As String = GetValueByName("主筋长度基准位置")
        Dim isEqualArea As Boolean = True '判断顶面和底面面积是否相等 2018.6.3
        ' Equal end areas (within 1) mark a prismatic column. Each branch below demands one
        ' combination of this and the bar direction, and reports an error through JudgeBox
        ' otherwise.
        If Math.Abs((oriSolidClass.mTopObj.CalcArea - oriSolidClass.mLowObj.CalcArea)) > 1.0 Then
            isEqualArea = False
        End If

        Dim clmc As String = "立柱 " & gjlb & " 计算错误"
        Dim hookZJ As Double = 0
        ' String.Contains searches for gjlb inside the literal list, so any category that is a
        ' substring of the list matches. This branch needs equal areas and upward bars.
        If "顶标高柱钢筋,墩头暗梁1,墩头暗梁2".Contains(gjlb) Then    '如果是暗梁1，2 顶标高柱的顶部筋和嵌固部位，按顶标高柱处理。2018.1.5
            '如果钢筋方向是向下，并不是顶标高柱
            If Not isEqualArea OrElse Not IsPierTowardsUp Then
                RebarEngine.PubModule.CalDoc.JudgeBox(clmc, CBase)
                Exit Sub

            End If
            ' Bent anchorage: end hoops come first and set hookZJ to their bar diameter, then the
            ' side mesh uses hookZJ to offset its outer bars.
            If gjxx.Equals("弯锚") Then
                CalcRectHookOfPier(solidClass, oriSolidClass, gjxx, hookZJ)
                CalcXYRebarOfRectPier(solidClass, oriSolidClass, hookZJ)
            ElseIf gjxx.Equals("直锚") Then '第一节。
                ' Straight anchorage: end hoops, then the sloped-column bars along each face.
                CalcRectHookOfPier(solidClass, oriSolidClass, gjxx, hookZJ)
                CalcJerkOfPier(solidClass, oriSolidClass, "矩形", hookZJ)
            End If
        ElseIf "墩头柱钢筋,顶梁,嵌固暗梁1,嵌固暗梁2".Contains(gjlb) Then    '如果是暗梁1，2 嵌固部位(第一节，嵌固部位是暗梁，按底标高处理)。
            ' This branch requires equal areas and downward bars.
            If Not isEqualArea OrElse IsPierTowardsUp Then
                RebarEngine.PubModule.CalDoc.JudgeBox(clmc, CBase)
                Exit Sub
            End If

            CalcRectHookOfPier(solidClass, oriSolidClass, gjxx, hookZJ)
            CalcXYRebarOfRectPier(solidClass, oriSolidClass, hookZJ)
        ElseIf "顶柱钢筋".Contains(gjlb) Then '钢筋方向是向上的
            ' This branch requires differing end areas (a tapered or trimmed column) and upward
            ' bars.
            If isEqualArea OrElse Not IsPierTowardsUp Then
                RebarEngine.PubModule.CalDoc.JudgeBox(clmc, CBase)
                Exit Sub
            End If

            If gjxx.Equals("弯锚") Then
                ' No end hoops are placed in this case, so a hoop diameter of 0 is passed.
                CalcXYRebarOfRectPier(solidClass, oriSolidClass, 0)
            ElseIf gjxx.Equals("直锚") Then
                CalcRectHookOfPier(solidClass, oriSolidClass, gjxx, hookZJ)
                CalcJerkOfPier(solidClass, oriSolidClass, "矩形", hookZJ)
            End If
        ElseIf "地下室柱钢筋".Contains(gjlb) Then '如果是地下室柱.钢筋方向仍是向上的
            ' This branch requires differing end areas and downward bars; hookZJ is still 0
            ' because no end hoops were placed.
            If isEqualArea OrElse IsPierTowardsUp Then
                RebarEngine.PubModule.CalDoc.JudgeBox(clmc, CBase)
                Exit Sub
            End If
            CalcXYRebarOfRectPier(solidClass, oriSolidClass, hookZJ)
        End If
    End Sub
    ''' <summary>
    ''' 计算圆形柱的钢筋
    ''' </summary>
    ''' <param name="gjlb">钢筋类别</param>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <remarks></remarks>
    Private Sub CalcRebarOfCirclePier(ByVal gjlb As String, ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass)
        ' Read here and handed to CalcHookRebarOfCirclePier, which compares it with SingleSpiral
        ' and DoubleSpiral to choose ring hoops or a spiral.
        Dim gjxx As String = GetValueByName("主筋长度基准位置")
        Dim isEqualArea As Boolean = True '判断顶面和底面面积是否相等 2018.6.3
        If Math.Abs((oriSolidClass.mTopObj.CalcArea - oriSolidClass.mLowObj.CalcArea)) > 1.0 Then
            isEqualArea = False
        End If

        Dim clmc As String = "立柱 " & gjlb & " 计算错误"
        Dim hookZJ As Double = 0
        ' Equal areas and upward bars: end hoops or spiral, then the sloped side bars.
        If "顶标高柱钢筋,墩头暗梁1,墩头暗梁2".Contains(gjlb) Then    '如果是暗梁1，2 顶标高柱的顶部筋和嵌固部位，按顶标高柱处理。2018.1.5
            '-如果钢筋方向是向下，并不是顶标高柱

            If Not isEqualArea OrElse Not IsPierTowardsUp Then
                RebarEngine.PubModule.CalDoc.JudgeBox(clmc, CBase)
                Exit Sub
            End If

            CalcHookRebarOfCirclePier(solidClass, oriSolidClass, gjxx, hookZJ)
            CalcJerkOfPier(solidClass, oriSolidClass, "圆形", hookZJ)  '第一节。
        ElseIf "墩头柱钢筋,顶梁,嵌固暗梁1,嵌固暗梁2".Contains(gjlb) Then    '如果是暗梁1，2 嵌固部位(第一节，嵌固部位是暗梁，按底标高处理)。
            ' Equal areas and downward bars: end hoops or spiral, then the centre mesh.
            If Not isEqualArea OrElse IsPierTowardsUp Then
                RebarEngine.PubModule.CalDoc.JudgeBox(clmc, CBase)
                Exit Sub
            End If

            CalcHookRebarOfCirclePier(solidClass, oriSolidClass, gjxx, hookZJ)
            CalcNewMeshRebarOfCirclePier(solidClass, oriSolidClass, hookZJ)
        ElseIf "顶柱钢筋".Contains(gjlb) Then '钢筋方向是向上的
            ' Differing areas and upward bars: end hoops or spiral, then sloped side bars.
            If isEqualArea OrElse Not IsPierTowardsUp Then
                RebarEngine.PubModule.CalDoc.JudgeBox(clmc, CBase)
                Exit Sub
            End If
            CalcHookRebarOfCirclePier(solidClass, oriSolidClass, gjxx, hookZJ)
            CalcJerkOfPier(solidClass, oriSolidClass, "圆形", hookZJ)
        ElseIf "地下室柱钢筋".Contains(gjlb) Then '如果是地下室柱.钢筋方向仍是向上的
            ' Differing areas and downward bars: end hoops or spiral, then the centre mesh.
            If isEqualArea OrElse IsPierTowardsUp Then
                RebarEngine.PubModule.CalDoc.JudgeBox(clmc, CBase)
                Exit Sub
            End If
            CalcHookRebarOfCirclePier(solidClass, oriSolidClass, gjxx, hookZJ)
            CalcNewMeshRebarOfCirclePier(solidClass, oriSolidClass, hookZJ) '2018.2.1
        End If
    End Sub

    ''' <summary>
    ''' 扩增立柱面的对象。并添加延伸线段属性。
    ''' </summary>
    ''' <param name="pgClass">构件对象</param>
    ''' <param name="newObj">新的面对象</param>
    ''' <param name="isTop">是否顶面</param>
    ''' <remarks></remarks>
    Private Sub ResetObj(ByRef pgClass As GraphicsClass, ByVal newObj As GraphicsBlock, ByVal isTop As Boolean)
        ' A missing face leaves pgClass unchanged. Otherwise the face is offset by bhc, its points
        ' are merged and ordered, and the face plus ordered points replace either the top or the
        ' low slot.
        If newObj Is Nothing Then Exit Sub
        Dim ext As GraphicsBlock = Nothing
        LayerObjectClass.GetExtenGraphy(newObj, CDbl(bhc), ext, True)
        Dim transPs As PointDouble() = Nothing
        LayerObjectClass.UnionTransOrderPs(ext, transPs)
        LayerObjectClass.TransOrderPs(transPs)
        If isTop Then
            pgClass.topObj = newObj
            pgClass.topObjPs = transPs
        Else
            pgClass.lowObj = newObj
            pgClass.lowObjPs = transPs
        End If
    End Sub

    ''' <summary>
    ''' 获取与立柱相交的支座. 获取相交梁或者墙 2017.9.26
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="curEle"></param>
    ''' <param name="pillarPg"></param>
    ''' <param name="listAims"></param>
    ''' <returns>true:有立柱相交实体,并获取到有效相交支座对象集</returns>
    ''' <remarks></remarks>
    Private Function GetAimsIntersectBoard(ByVal m_doc As Document, ByVal curEle As Element, ByVal pillarPg As GraphicsClass, ByRef listAims As List(Of GraphicsClass)) As Boolean
        ' Beams and walls touching the column are searched with a tolerance of 5.0 passed to the
        ' filter.
        Dim intersectColBeam As List(Of Element) = FilterElementClass.GetIntersectElements(m_doc, curEle, "结构框架", 5.0) '获取相交梁
        Dim intersectColWall As List(Of Element) = FilterElementClass.GetIntersectElements(m_doc, curEle, "墙", 5.0) '获取相交墙
        ' With no beam and no wall there is nothing to anchor into.
        If (intersectColBeam Is Nothing OrElse intersectColBeam.Count = 0) AndAlso (intersectColWall Is Nothing OrElse intersectColWall.Count = 0) Then Return False
        Dim aimsEle As List(Of Element) = Nothing
        Dim isBeam As Boolean = False
        ' Beams take priority; walls are used only when no beam intersects.
        If Not intersectColBeam Is Nothing AndAlso intersectColBeam.Count > 0 Then
            aimsEle = intersectColBeam
            isBeam = True
        Else
            aimsEle = intersectColWall
        End If

        Dim aimsPg As New List(Of GraphicsClass)
        For Each ele As Element In aimsEle
            ' Each support is rebuilt with zero offset; supports lacking a top or bottom outline
            ' are skipped.
            Dim aimsPgClass As GraphicsClass = GetEleObj(m_doc, m_doc.Application, ele, 0.0) '构建"构件对象",获取其顶部及底部边缘线段 2017.9.25
            If aimsPgClass Is Nothing OrElse aimsPgClass.lowObj Is Nothing OrElse aimsPgClass.topObj Is Nothing Then Continue For
            '如果,相交支座的顶标高高于立柱h,则忽视
            Dim bl2 As Boolean = False
            ' A support is kept in two cases. Downward bars: the support top is above the column
            ' top minus 1, and the column bottom lies below the support bottom. Either direction:
            ' the column top stands more than 5 above the support top, and the column bottom is at
            ' or above the support bottom. Example: column 2400–6000 on a beam 2000–2600 gives
            ' 3400 > 5 and 400 ≥ 0, so the beam is kept.
            If Not IsPierTowardsUp AndAlso pillarPg.topHeight - aimsPgClass.topHeight < 1.0 AndAlso pillarPg.lowHeight - aimsPgClass.lowHeight < 0 Then
                bl2 = True
            ElseIf pillarPg.topHeight - aimsPgClass.topHeight > 5.0 AndAlso pillarPg.lowHeight - aimsPgClass.lowHeight >= 0 Then
                bl2 = True
            End If

            If Not bl2 Then Continue For
            ' The support's reinforcement profile supplies the cover values GetBaseBhc reads
            ' later.
            aimsPgClass.colProfile = RebarFunc.RebarDbClass.LoadRebarData(m_doc, ele)  '获取相交图层的保护层厚度 2018.1.28
            aimsPg.Add(aimsPgClass)
        Next
        ' With several beams, the largest bottom outline (merged to union form unless circular)
        ' must close into a loop; otherwise the whole list is dropped.
        If isBeam AndAlso aimsPg.Count > 1 Then  '如果,相交支座是梁,且相交支座大于1个 且相交支座集中有立柱长度小于梁宽的,则判断无效. 2017.10.31
            Dim colAims As New Collection
            For Each aimsClass As GraphicsClass In aimsPg
                colAims.Add(aimsClass.lowObj)
            Next
            Dim maxObj As GraphicsBlock = LayerObjectClass.GetMaxAreaGraphy(GraphicsMathLib.PubModule.CadObj, colAims)
            If maxObj Is Nothing Then
                aimsPg = Nothing
            End If
            Dim maxUnionObj As GraphicsBlock = Nothing
            Dim jmType As String = SameGraphyClass.GetJMType(maxObj)
            If jmType <> "圆形" Then LayerObjectClass.UionObjToUnion(maxObj, maxUnionObj)
            If Not GraphicOperation.IsGraphyLoop(maxUnionObj) Then aimsPg = Nothing
        End If

        ' An empty list is treated like no supports.
        If aimsPg IsNot Nothing AndAlso aimsPg.Count = 0 Then aimsPg = Nothing
        If aimsPg Is Nothing Then Return False
        listAims = aimsPg
        ' The list is handed back whenever it is non-empty, but the result is True only for beams.
        Return isBeam
    End Function

    ''' <summary>
    ''' 构建交叉支座实体. 与实体,无法被完全减去的. 由此实体去相减
    ''' </summary>
    ''' <param name="pgClass"></param>
    ''' <param name="listAimsPg"></param>
    ''' <returns></returns>
    ''' <remarks>构建交叉支座实体.
    ''' 注:支座未必全与立柱相交.
    ''' 1,如果支座中包含立柱侧边未被相交的情况.
    ''' 只能选择定支座高差200.由于位于同一个标高. 或者取最低的即可.
    ''' 2,当支座包含立柱处于上下顶标高.求交方向,从上至下. 与之相反如果支座的上边缘高于柱子过高
    ''' 则会报错. 获取多出的一部分.与另一个重合.会被判定为有不同的实体. 且体积相差过多
    '''   （统一方案. 情况1全部按情况2处理)
    ''' </remarks>
    Private Function ConStructIntersectSolid(ByVal pgClass As GraphicsClass, ByVal listAimsPg As List(Of GraphicsClass)) As AimsCuttingParaClass
        ' prod is the extrusion direction: downward by default, and upward for upward bars.
        Dim aimsCutting As New AimsCuttingParaClass
        Dim prod As XYZ = -XYZ.BasisZ
        Dim centerZ As Double = 0
        Dim tickness As Double = 0
        Dim aimsCutSolids As New List(Of Solid)
        For Each aimsPgClass As GraphicsClass In listAimsPg
            ' Each support's bottom outline is extruded from its top (upward bars) or its bottom
            ' (downward bars) past the column end, with 100 extra so the prism clears the end
            ' face. Example upward: column top 6000, support top 2600 gives a thickness of 3500
            ' starting at 2600.
            If IsPierTowardsUp Then
                prod = XYZ.BasisZ
                tickness = pgClass.topHeight - aimsPgClass.topHeight + 100.0
                centerZ = aimsPgClass.topHeight
            Else
                tickness = aimsPgClass.lowHeight - pgClass.lowHeight + 100.0
                centerZ = aimsPgClass.lowHeight
            End If
            Dim aimsSolid As Solid = GraphicOperation.ConstructSolidByGraphicsBlock(aimsPgClass.lowObj, centerZ, prod, tickness)
            ' Outlines that fail to extrude are skipped.
            If aimsSolid Is Nothing Then Continue For
            aimsCutSolids.Add(aimsSolid)
        Next
        ' The union of the support prisms is the cut used when bars are trimmed at the slab edge.
        If aimsCutSolids.Count > 0 Then
            Dim unionSolid As Solid = GeometryCalculation.GetUnionSolid(aimsCutSolids(0), aimsCutSolids.ToArray)
            aimsCutting.CutByBoardEdge = unionSolid
        End If
        Dim maxAimL As Double = 0.0
        Dim maxAimH As Double = 0.0
        ' The direction flag is inverted here, so upward bars get the lowest support bottom and
        ' top, and downward bars the highest. The second set of prisms therefore starts at the
        ' lowest support top (upward) or the highest support bottom (downward).
        GetAimsTopAndBottomHeight(listAimsPg, Not IsPierTowardsUp, maxAimL, maxAimH)

        If IsPierTowardsUp Then
            tickness = pgClass.topHeight - maxAimH + 100.0
            centerZ = maxAimH
        Else
            tickness = maxAimL - pgClass.lowHeight + 100.0
            centerZ = maxAimL
        End If

        ' The column end facing the supports is offset by bhc, to find the part of that end not
        ' covered by any support.
        Dim pgClassObj As GraphicsBlock = pgClass.topObj
        If Not IsPierTowardsUp Then pgClassObj = pgClass.lowObj
        Dim pgClassExtend1 As GraphicsBlock = Nothing
        LayerObjectClass.GetExtenGraphy(pgClassObj, CDbl(bhc), pgClassExtend1, False)
        '构建支座重合区域，用来与立柱相减。用后，要从立柱中去除交叉部分。
        Dim unionProfile As GraphicsBlock = GetUnionObj(listAimsPg)
        Dim notAimsOriginObj As UnionBlock() = Nothing
        ' notAimsOriginObj receives the pieces of the offset column end that lie outside that
        ' outline.
        OverlayClass.GetNotOverGraphy2(GraphicsMathLib.PubModule.CadObj, pgClassExtend1, unionProfile, notAimsOriginObj)
        ' Uncovered pieces are extruded over the same height range and added to the support
        ' prisms, so CutNotByBoardEdge spans the whole column end. It is built only when at least
        ' one support prism exists.
        If aimsCutSolids.Count > 0 Then
            If Not notAimsOriginObj Is Nothing Then
                For Each notAimsObj As GraphicsBlock In notAimsOriginObj
                    Dim jmType As String = SameGraphyClass.GetJMType(notAimsObj)
                    If jmType <> "圆形" Then
                        LayerObjectClass.UnionTransOrderUnion(notAimsObj, notAimsObj)
                    End If
                    LayerObjectClass.GetExtenGraphy(notAimsObj, 0.0, notAimsObj, False)
                    Dim aimsSolid As Solid = GraphicOperation.ConstructSolidByGraphicsBlock(notAimsObj, centerZ, prod, tickness)
                    If aimsSolid Is Nothing Then Continue For
                    aimsCutSolids.Add(aimsSolid)
                Next
            End If
            Dim finishAimsCutSolid As Solid = GeometryCalculation.GetUnionSolid(aimsCutSolids(0), aimsCutSolids.ToArray)
            aimsCutting.CutNotByBoardEdge = finishAimsCutSolid
        End If
        ' These extremes come from the inverted-direction call above, not from the values Calc
        ' computed.
        aimsCutting.maxAimsTopH = maxAimH '记录交叉支座的最高标高.
        aimsCutting.maxAimsLowH = maxAimL '记录交叉支座的最低标高
        aimsCutting.boardUnionObj = unionProfile
        Return aimsCutting
    End Function

    ''' <summary>
    ''' 获取交叉支座的最低高度、最高高度
    ''' </summary>
    ''' <param name="listAimsPg">交叉支座</param>
    ''' <param name="IsPierTowardsUp">钢筋朝向</param>
    ''' <param name="aimsLowH">最低高度</param>
    ''' <param name="aimsTopH">最高高度</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAimsTopAndBottomHeight(ByVal listAimsPg As List(Of GraphicsClass), ByVal IsPierTowardsUp As Boolean, ByRef aimsLowH As Double, ByRef aimsTopH As Double) As Boolean
        '   获取交叉柱子最低的高度.选择交叉支座的最低高度.
        If listAimsPg Is Nothing Then Return False
        ' The first support seeds both values. Each later one replaces a value only if it is
        ' higher (upward) or lower (downward), so the two extremes may come from different
        ' supports. An empty list returns True with both outputs untouched; Nothing returns False.
        For index As Integer = 0 To listAimsPg.Count - 1
            Dim aimsPg As GraphicsClass = listAimsPg(index)  '交叉构件对象. 包括其边缘高度
            If index = 0 Then
                aimsLowH = aimsPg.lowHeight
                aimsTopH = aimsPg.topHeight
            Else
                If IsPierTowardsUp Then
                    If (aimsPg.lowHeight > aimsLowH) Then
                        aimsLowH = aimsPg.lowHeight
                    End If
                    If (aimsPg.topHeight > aimsTopH) Then
                        aimsTopH = aimsPg.topHeight
                    End If
                Else
                    If (aimsPg.lowHeight < aimsLowH) Then
                        aimsLowH = aimsPg.lowHeight
                    End If
                    If (aimsPg.topHeight < aimsTopH) Then
                        aimsTopH = aimsPg.topHeight
                    End If
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 获取相交支座重合区域
    ''' </summary>
    ''' <param name="listAimsPg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetUnionObj(ByVal listAimsPg As List(Of GraphicsClass)) As GraphicsBlock
        ' Bottom outlines of all supports are gathered; the one with the largest area is kept and
        ' converted to union form, and callers use it as the supports' footprint.
        Dim col As New Collection
        For Each pg As GraphicsClass In listAimsPg
            col.Add(pg.lowObj)
        Next
        Dim maxObj As GraphicsBlock = LayerObjectClass.GetMaxAreaGraphy(GraphicsMathLib.PubModule.CadObj, col)
        If maxObj Is Nothing Then
            listAimsPg = Nothing
        End If
        Dim maxUnionObj As GraphicsBlock = Nothing
        LayerObjectClass.UionObjToUnion(maxObj, maxUnionObj)
        Return maxUnionObj
    End Function

    ''' <summary>
    ''' 辨别点所在的相交支座
    ''' </summary>
    ''' <param name="oriXyz"></param>
    ''' <param name="listAimsPg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IdentifyNodeSetBoard(ByVal oriXyz As XYZ, ByVal listAimsPg As List(Of GraphicsClass)) As GraphicsClass
        ' Only the point's X and Y are used. The first support whose bottom outline contains the
        ' point is returned; if none does, the result is Nothing and callers skip the
        ' support-based adjustment.
        If listAimsPg Is Nothing OrElse listAimsPg.Count = 0 Then Return Nothing
        Dim tempPoint As PointDouble = TransformGraphy.XYToPointDouble(oriXyz)
        Dim aimsPgClass As GraphicsClass = Nothing
        Dim minDists() As Double = Nothing
        For Each aimsPg As GraphicsClass In listAimsPg
            If OverlayClass.IsPointInGraphy(aimsPg.lowObj, tempPoint) = False Then
                '点不在中,计算点到线段的距离.
                '取最短距离
                Dim dist As Double = ComponentMath.GetPtToObjMinLen(tempPoint, aimsPg.lowObj)
                If minDists Is Nothing Then
                    ReDim minDists(0)
                Else
                    ReDim Preserve minDists(minDists.Length)
                End If
                minDists(minDists.Length - 1) = dist
            Else
                '点在支座中. 获取中断
                aimsPgClass = aimsPg
                Exit For
            End If
        Next
        Return aimsPgClass
    End Function

    ''' <summary>
    ''' 辨别点所在的端泵，如果不处于任何端泵中，获取最近的一个
    ''' </summary>
    ''' <param name="oriXyz"></param>
    ''' <param name="listAimsPg"></param>
    ''' <param name="reAimsPg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IdentifyMinDistBoard(ByVal oriXyz As XYZ, ByVal listAimsPg As List(Of GraphicsClass), ByRef reAimsPg As GraphicsClass) As Boolean
        ' The output is cleared first, so a False return leaves it Nothing.
        reAimsPg = Nothing
        If listAimsPg Is Nothing OrElse listAimsPg.Count = 0 Then Return False
        Dim tempPoint As PointDouble = TransformGraphy.XYToPointDouble(oriXyz)
        Dim minDists() As Double = Nothing
        For Each aimsPg As GraphicsClass In listAimsPg
            ' IsVisible is the containment test here, and the first support it accepts is returned
            ' at once.
            If LayerObjectClass.IsVisible(aimsPg.lowObj, tempPoint) = True Then
                '点在支座中
                reAimsPg = aimsPg
                Exit For
            End If

            '点不在中,计算点到线段的距离.
            Dim dist As Double = ComponentMath.GetPtToObjMinLen(tempPoint, aimsPg.lowObj)
            ' Distances are appended in list order, so when no support matched, the array index
            ' lines up with listAimsPg.
            If minDists Is Nothing Then
                ReDim minDists(0)
            Else
                ReDim Preserve minDists(minDists.Length)
            End If
            minDists(minDists.Length - 1) = dist

        Next
        '没有支座包含这个线段. 找到距离最近的那个.计算
        If reAimsPg Is Nothing Then
            ' Falls back to the nearest support. Example: distances 120, 40 and 75 pick the second
            ' support.
            reAimsPg = listAimsPg(0)
            Dim minDist As Double = minDists(0)
            For index As Integer = 1 To minDists.Length - 1
                If minDists(index) < minDist Then
                    reAimsPg = listAimsPg(index)
                    minDist = minDists(index)
                End If
            Next
        End If
        ' Any non-empty list returns True with reAimsPg set, so callers get a support to read
        ' heights from.
        Return True
    End Function

    ''' <summary>
    ''' 获取各立柱的实体集
    ''' </summary>
    ''' <param name="hotSolids">热实体集</param>
    ''' <param name="isReverse">是否计算时反向排序</param>
    ''' <param name="aimsCutting">支座切割实体相关数据类</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSolidParaClass(ByVal hotSolids As Solid(), ByVal isReverse As Boolean, ByVal aimsCutting As AimsCuttingParaClass) As List(Of SolidParaClass)
        If hotSolids Is Nothing AndAlso hotSolids.Length = 0 Then Return Nothing
        Dim dicHhAngle As New Dictionary(Of Double, String) '面序号，高段 -- 暂时没有用到。为删重
        Dim listSolidClass As New List(Of SolidParaClass)

        ' Each solid is reduced to its highest upward-facing and lowest downward-facing planar
        ' faces, optionally cut by the support solid, and wrapped in a SolidParaClass holding both
        ' the original and the cut geometry.
        For Each curSolid As Solid In hotSolids
            If curSolid Is Nothing Then Continue For
            Dim topObj As GraphicsBlock = Nothing '柱顶面 最大的面
            Dim topMaxH As Double = Double.MinValue
            Dim lowObj As GraphicsBlock = Nothing '柱底面 最小的面
            Dim lowMinH As Double = Double.MaxValue

            '获取上底面和下底面
            For Each curFace As Face In curSolid.Faces  '求出上下的底面
                ' Only planar faces whose normal matches +Z or -Z under IsSameXYZ take part;
                ' sloped and curved faces are ignored when picking the ends.
                If TypeOf curFace Is PlanarFace Then
                    Dim curObj As GraphicsBlock = Nothing '当前面
                    Dim curH As Double = 0  '当前高度
                    Dim faceDir As XYZ = CType(curFace, PlanarFace).FaceNormal
                    If ThreeDCalcClass.IsSameXYZ(faceDir, XYZ.BasisZ) Then
                        RebarFunc.GraphyTransFormClass.TransformPlanarFaceToGraphicsBlock(CType(curFace, PlanarFace), curObj, curH)
                        If curH > topMaxH Then
                            topMaxH = curH
                            topObj = curObj
                        End If
                    ElseIf ThreeDCalcClass.IsSameXYZ(faceDir, -XYZ.BasisZ) Then
                        RebarFunc.GraphyTransFormClass.TransformPlanarFaceToGraphicsBlock(CType(curFace, PlanarFace), curObj, curH)
                        If curH < lowMinH Then
                            lowMinH = curH
                            lowObj = curObj
                        End If
                    End If
                End If
            Next


            ' Defaults: without a cutting solid, or when the intersection fails, the cut data
            ' equal the original.
            Dim tempSolid As Solid = curSolid
            Dim tempTopObj As GraphicsBlock = topObj
            Dim tempLowObj As GraphicsBlock = lowObj

            '切割实体      '如果实体体积集本身就小 2017.11.22
            If aimsCutting IsNot Nothing Then
                Dim curCutSolid As Solid = Nothing '用于当前实体切割的实体
                ' With "是" and a slab-edge cut available, the support prisms alone trim the
                ' column; otherwise the fuller cut that includes the uncovered end pieces is used.
                If SFABBFG = "是" AndAlso Not aimsCutting.CutByBoardEdge Is Nothing Then
                    curCutSolid = aimsCutting.CutByBoardEdge
                Else
                    curCutSolid = aimsCutting.CutNotByBoardEdge
                End If
                ' On success, tempSolid becomes the part of the column shared with the cutting
                ' solid, and its end outlines and heights are read again.
                Dim resultFlag As Boolean = GraphicOperation.WhetherTwoSolidsIntersect(curSolid, curCutSolid, tempSolid)  '获取与柱相交的实体
                If resultFlag Then   '获取顶底面轮廓
                    GraphicOperation.GetSolidTopAndDownGraphy(tempSolid, tempTopObj, tempLowObj, topMaxH, lowMinH)
                Else
                    tempSolid = curSolid
                End If
            End If

            ' Face data for the cut solid, keyed by face number, supply each face's YVector and
            ' cosValue to the bar-tracing steps.
            Dim pfDic As Dictionary(Of Integer, SolidFaceParaClass) = GetNewCutingSolidObj(tempSolid, IsPierTowardsUp) '获取立柱实体相对应的面集
            '根据柱子实体的两边面和端柱时,立柱的顶部和底部的面序号重新求取立柱的实体两个恒面的高度. 新增原始高度和新增原始对象
            Dim tempSolidClass As New SolidParaClass(curSolid, tempSolid, pfDic, topObj, lowObj, tempTopObj, topMaxH, tempLowObj, lowMinH)
            listSolidClass.Add(tempSolidClass)
        Next

        Dim reSolidClass As New List(Of SolidParaClass)
        ' Selection sort by descending top height. Example: tops 3000, 6000 and 4500 come out as
        ' 6000, 4500, 3000; ties keep the earlier solid first.
        Do While listSolidClass.Count > 0   '重新排序
            Dim index As Integer = 0
            Dim leng As Double = listSolidClass(0).mTopH

            For index1 As Integer = 1 To listSolidClass.Count - 1
                If leng < listSolidClass(index1).mTopH Then
                    leng = listSolidClass(index1).mTopH
                    index = index1
                End If
            Next
            reSolidClass.Add(listSolidClass(index))
            listSolidClass.RemoveAt(index)
        Loop

        ' solidStyle is the 1-based rank after sorting, and solidCount is the total.
        For index As Integer = 1 To reSolidClass.Count
            reSolidClass(index - 1).solidStyle = index
            reSolidClass(index - 1).solidCount = reSolidClass.Count
        Next
        Return reSolidClass
    End Function

    ''' <summary>
    ''' 计算矩形柱的曲柱
    ''' </summary>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <param name="jmxz">截面形状</param>
    ''' <param name="hoopZJ">曲柱的箍筋直径</param>
    ''' <remarks></remarks>
    Private Sub CalcJerkOfPier(ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal jmxz As String, ByVal hoopZJ As Double)
        ' Bar info for the sloped-column side bars. The shape string picks the rectangular or
        ' circular layout; any other shape places nothing.
        Dim jsGjxx As String = GetValueByName("顶层曲柱侧筋")
        If jmxz.Equals("矩形") Then
            ArrangeJerkOfRectPier(jsGjxx, solidClass, oriSolidClass, hoopZJ)
        ElseIf jmxz.Equals("圆形") Then
            ArrangeJerkOfCirclePier(jsGjxx, solidClass, oriSolidClass, hoopZJ)
        End If
    End Sub

    ''' <summary>
    ''' 计算矩形柱的曲柱
    ''' </summary>
    ''' <param name="gjxx">曲柱侧筋的工程信息</param>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <param name="hoopZJ">曲柱的箍筋直径</param>
    ''' <remarks></remarks>
    Private Sub ArrangeJerkOfRectPier(ByVal gjxx As String, ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal hoopZJ As Double)
        ' Empty or unparsable info places nothing.
        If String.IsNullOrWhiteSpace(gjxx) Then Exit Sub
        Dim calcEngStr As String = CalcEngineerNameDJ
        Dim additionalBendFeet As Double = 0.0 '附加弯折
        Dim reinInfo As ReinInfoAnalyClass = AnalyRebarInfo(gjxx)
        If reinInfo Is Nothing Then Exit Sub
        Dim zj As Double = reinInfo.zj
        Dim JM As Double = 0
        Dim lb As String = reinInfo.lb
        Dim gs As Integer = reinInfo.gs
        ' Distance from the end face to the bar axis is the cover plus half the diameter, e.g. 25
        ' + 20/2 = 35.
        Dim qbjl As Double = bhc + reinInfo.zj / 2.0 '起步距
        Dim needHook As Boolean = False '是否需要做弯钩
        ' Hooks are added only when the global hook flag is on and the bar category equals MustLB.
        If isHook AndAlso lb.Equals(MustLB) Then needHook = True

        ' The total bar count is split over the four faces; see SetCjDistribution.
        Dim cjArr() As Integer = SetCjDistribution(gs)
        Dim oriSolidBH As Double = oriSolidClass.mTopH '原始实体最顶面的标高
        Dim oriSolidBL As Double = oriSolidClass.mBottomH '原始实体底面的标高
        Dim solidBH As Double = solidClass.mTopH '计算实体最顶面的标高
        Dim solidBL As Double = solidClass.mBottomH

        ' The original end faces are offset by cover plus the hoop adjustment, giving the lines
        ' the bar axes run on. Cover 25 with GJSFBR on, hoop 10 and bar 20 give 45.
        Dim extendLen As Double = bhc + GetAdjustSpaceSkinLen(hoopZJ, reinInfo.zj)  '曲柱中,判断里边向外扩展距离
        Dim oriTopObj As GraphicsBlock = Nothing, oriLowObj As GraphicsBlock = Nothing
        '根据底部和上部的支座面,生成扩展的实体.
        LayerObjectClass.GetExtenGraphy(oriSolidClass.mTopObj, extendLen, oriTopObj, True)
        LayerObjectClass.GetExtenGraphy(oriSolidClass.mLowObj, extendLen, oriLowObj, True)

        '转化为和实体一样的格式.
        Dim targetOriPoint As PointDouble = ComponentMath.GetOriginPtByMbr(oriTopObj.DblMbr)
        Dim lowTrans() As PointDouble = GraphicOperation.GraphyTransOrderPs(oriLowObj)
        Dim topTrans() As PointDouble = GraphicOperation.GraphyTransOrderPs(oriTopObj)
        Dim leng1 As Double = ComponentMath.CalcDistance(lowTrans(0), lowTrans(1))
        Dim leng2 As Double = ComponentMath.CalcDistance(lowTrans(1), lowTrans(2))

        ' If the first edge is not longer than the second by more than 1, the distribution is
        ' rotated one place so the larger counts move to the next faces. Example: 10 bars give
        ' {3,3,2,2}, rotated to {2,3,3,2}.
        If Not leng1 - leng2 > 1.0 Then
            MoveArrNext(cjArr)
        End If

        Dim height As Double = Math.Abs(solidBH - solidBL)
        Dim cutSolid As Solid = solidClass.cutSolid
        Dim isTowardsDown As Boolean = False '是否钢筋向下.  钢筋的朝向. 用于后方计算板顶底筋.(2018.5.22)
        ' A cut that changed the volume by 0.01 or more means supports trimmed the column, and the
        ' start point is then raised to the nearest support top.
        If Not Math.Abs(solidClass.cutSolid.Volume - solidClass.solid.Volume) < 0.01 Then
            isTowardsDown = True
        End If

        Dim rjTag As String = "曲柱"
        Dim bzclTag As String = "弯折"
        Dim rebarHook0 As RebarHookOrientation = RebarHookOrientation.Left
        Dim rebarHook1 As RebarHookOrientation = RebarHookOrientation.Right
        ' Face i runs from corner i to corner i+1 on both offset outlines. Its bars start at
        ' corner i, so each corner bar belongs to only one face.
        For index As Integer = 0 To cjArr.Count - 1
            Dim gs1 As Integer = cjArr(index)
            If gs1 = 0 Then Continue For
            Dim extendMove As Double = 0 ' 外扩距离
            Dim spaceMove As Double = 0 '间距问题 2018.4.3
            Dim tempBeglTrans As PointDouble = lowTrans(index)
            Dim tempEndlTrans As PointDouble = topTrans(index)
            Dim dipAngle As Double = ComponentMath.GetLineAngle(lowTrans(index + 1), tempBeglTrans)
            ' With more than one bar, the spacing is the edge length over the count, separately on
            ' the bottom and top edges, so a tapered face keeps its bars matched. Example: a 600
            ' edge with 3 bars puts them at 0, 200 and 400 from the corner.
            If gs1 > 1 Then
                extendMove = ComponentMath.CalcDistance(tempBeglTrans, lowTrans(index + 1)) / gs1
                spaceMove = ComponentMath.CalcDistance(tempEndlTrans, topTrans(index + 1)) / gs1
            End If

            For index1 As Integer = 0 To gs1 - 1
                Dim tempBegPoint As PointDouble = ComponentMath.GetExtendPt(tempBeglTrans, dipAngle, extendMove * index1)
                Dim tempEndPoint As PointDouble = ComponentMath.GetExtendPt(tempEndlTrans, dipAngle, spaceMove * index1)
                ' Bottom points sit at the original bottom height and top points at the original
                ' top height, so each bar spans the whole uncut column before trimming.
                Dim tempBegXyz As XYZ = GraphicOperation.PointDoubleToXYZ(tempBegPoint, oriSolidBL)
                Dim tempEndXyz As XYZ = GraphicOperation.PointDoubleToXYZ(tempEndPoint, oriSolidBH)
                Dim tempLine As XYZ = tempEndXyz - tempBegXyz
                ' The cosine of the bar's angle to vertical converts a vertical distance into a
                ' distance along the bar. A bar 60° from vertical gives 0.5, so 50 of height
                ' becomes 100 along the bar.
                Dim dChangeToZThick As Double = Math.Abs(Math.Cos(tempLine.AngleTo(XYZ.BasisZ)))
                ' The start is raised by the amount the cut raised the bottom, plus the cover.
                Dim leftEdgeExtend As Double = solidBL - oriSolidBL + bhc '将内部的点，向上延伸一定距离。
                Dim mobj As GraphicsClass = Nothing
                If leftEdgeExtend > 0 Then
                    ' For a trimmed column, the raise is measured to the nearest support's top
                    ' instead.
                    If isTowardsDown AndAlso IdentifyMinDistBoard(tempBegXyz, listAimsPg, mobj) Then  '获取端泵 2017.11.13
                        leftEdgeExtend = mobj.topHeight - oriSolidBL + bhc
                    End If
                    tempBegXyz = ThreeDCalcClass.GetExpendPt(tempBegXyz, tempLine, Unit.CovertToYC(leftEdgeExtend / dChangeToZThick))
                End If
                ' The end is pulled down by the amount the cut lowered the top plus the start
                ' distance. With no top cut and a start distance of 35, it moves 35 along the bar.
                leftEdgeExtend = oriSolidBH - solidBH + qbjl
                If leftEdgeExtend > 0 Then
                    tempEndXyz = ThreeDCalcClass.GetExpendPt(tempEndXyz, -tempLine, Unit.CovertToYC(leftEdgeExtend / dChangeToZThick))
                End If

                '删除与计算实体不相交的面. 比如对在墙中的p_qz002 立柱时. 端面过长. 但端柱时. 段面过短. 会将起步距下的钢筋仍算入
                '会发生起步距下没有筋的情况.
                If GraphicOperation.WhetherTheXyzIsInSolid(tempEndXyz, cutSolid, XYZ.BasisZ, height) = False Then Continue For

                ' Plan part of the bar, used for bend directions; Z is zeroed because only the
                ' plan direction matters.
                Dim vectLine As XYZ = New XYZ(tempLine.X, tempLine.Y, 0)  '取0,对后方各值没有影响.
                ' A vertical bar has no plan direction, so one is made: toward the outline centre
                ' for the face's first bar, otherwise perpendicular to the face edge.
                If ThreeDCalcClass.IsXYZDblNothing(vectLine) Then
                    Dim dirXyz As XYZ = Nothing
                    If index1 = 0 Then  '第一个弯折. 找垂直于拉伸开始的面
                        Dim txyz As XYZ = GraphicOperation.PointDoubleToXYZ(targetOriPoint, solidBL)
                        dirXyz = txyz - tempEndXyz
                    Else '获取线段间距的下个点. 获取初始弯折点 到最低点 的向量.取此线段法向量.
                        Dim nextPoint As PointDouble = ComponentMath.GetExtendPt(tempEndPoint, dipAngle + 90, 100)
                        Dim nextXyz As XYZ = GraphicOperation.PointDoubleToXYZ(nextPoint, solidBL)
                        dirXyz = nextXyz - tempEndXyz
                    End If
                    vectLine = New XYZ(dirXyz.X, dirXyz.Y, 0)
                End If

                '将弯折首端 延伸到 梁边.即起弯点的第一个相交点. 梁边端: 超出的部分不算. 距离那个截断面s点 点不相交. 则另取一个点构建线段. 取交点,如果交点与弯折的起弯点间距超过最大值
                '则不计算. 如果距离大于梁宽,不算. 如果距离小于梁宽. 延伸梁宽长度. 得到新线段 取新线段计算
                Dim tempXyz As XYZ = Nothing
                ' A start outside the cut solid is moved onto it. The first hit along the bar is
                ' pushed a further cover/cos inward, then compared with the point at the same plan
                ' position and the original start height.
                If Not GraphicOperation.WhetherTheXyzIsInSolid(tempBegXyz, cutSolid, XYZ.BasisZ, height) Then
                    Dim crossXyz As XYZ = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(tempBegXyz, tempEndXyz), cutSolid)
                    If Not ThreeDCalcClass.IsXYZDblNothing(crossXyz) Then
                        tempXyz = ThreeDCalcClass.GetExpendPt(crossXyz, tempLine, Unit.CovertToYC(bhc / dChangeToZThick))
                        Dim nextXyz2 As New XYZ(tempXyz.X, tempXyz.Y, tempBegXyz.Z)  '上部的相交点,其中X.Y 坐标取首个相交点.
                        If ThreeDCalcClass.IsSameXYZ(tempXyz, nextXyz2) Then
                            tempXyz = Nothing
                        Else
                            Dim tempVect2 As XYZ = tempXyz - nextXyz2 '首个相交点与第二个相交点 与tempLine 呈现是否顺/逆
                            Dim tempAngle As Double = ThreeDCalcClass.Get3DTwoLineAngle(tempVect2, tempLine) '夹角.
                            ' If the two are parallel to the bar, the start simply moves to the
                            ' pushed point. Otherwise the start drops to the start height at that
                            ' plan position, and the pushed point becomes a middle bend, giving a
                            ' three-point bar.
                            If tempAngle = 0 OrElse tempAngle = 180 Then
                                tempBegXyz = tempXyz
                                tempXyz = Nothing
                            Else '这行应该取不到. 视为垂直
                                tempBegXyz = nextXyz2
                                tempLine = tempXyz - tempBegXyz     '角度计算.
                            End If
                        End If
                    End If
                End If

                Dim begEndRDNHL As RvtNodeExpressClass = Nothing  '起步点
                ' Anchorage into a support is set only when supports exist. SetNodeValueOfRectPier
                ' may move the start by cover/cos along the reversed bar.
                If listAimsPg IsNot Nothing Then
                    SetNodeValueOfRectPier(zj, lb, bhc, -tempLine, -vectLine, tempBegXyz, begEndRDNHL)
                End If

                ' Coinciding start and end mean no bar remains.
                If ThreeDCalcClass.IsSameXYZ(tempBegXyz, tempEndXyz) Then Continue For '曲柱末尾重合,不计算.
                ' End bend node from the "柱顶部主筋下向弯折长度" formula, pointing along the plan direction;
                ' it is Nothing when that length is not positive.
                Dim ttExp As RvtNodeExpressClass = CalcTopWzNode(tempEndXyz, zj, vectLine)  '末尾点.

                '布置曲柱信息
                Dim listCirclePts As New List(Of XYZ) '曲柱平面中的点
                Dim mergeGS As Integer = 0
                Dim mergejs As String = ""
                Dim mergegszj As String = ""
                ' The bar has two points, or three when a middle bend was kept.
                listCirclePts.Add(tempBegXyz)
                If Not ThreeDCalcClass.IsXYZDblNothing(tempXyz) Then
                    listCirclePts.Add(tempXyz)
                    mergeGS = 1
                End If
                listCirclePts.Add(tempEndXyz)
                ' Segment lengths and their angle classes are written into mergejs and mergegszj
                ' for CalcNewRebar.
                SetRebarJSS(listCirclePts, mergejs, mergegszj, reinInfo, begEndRDNHL, ttExp)

                CalcNewRebar(gjxx, bzclTag, bzclTag, zj, lb, ClassName, ClassName, reinInfo.djType, listCirclePts, mergejs, mergegszj, reinInfo.barType, 1, "", additionalBendFeet, Nothing, needHook, rjTag, rjTag, RebarStyle.Standard, rebarHook0, rebarHook1, True, Nothing, False) '曲柱.
            Next
        Next
    End Sub

    ''' <summary>
    ''' 计算圆形柱的曲柱
    ''' </summary>
    ''' <param name="gjxx">曲柱侧筋的工程信息</param>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <param name="hoopZJ">曲柱的箍筋直径</param>
    ''' <remarks></remarks>
    Private Sub ArrangeJerkOfCirclePier(ByVal gjxx As String, ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal hoopZJ As Double)
        If String.IsNullOrWhiteSpace(gjxx) Then Exit Sub
        Dim calcEngStr As String = CalcEngineerNameDJ
        Dim additionalBendFeet As Double = 0.0 '附加弯折
        Dim reinInfo As ReinInfoAnalyClass = AnalyRebarInfo(gjxx)
        If reinInfo Is Nothing Then Exit Sub
        Dim zj As Double = reinInfo.zj
        Dim JM As Double = 0 ' 2018.01.15
        Dim lb As String = reinInfo.lb
        Dim gs As Integer = reinInfo.gs '支数　
        Dim qbjl As Double = bhc + reinInfo.zj / 2.0 '起步距
        Dim needHook As Boolean = False '是否需要做弯钩
        If isHook AndAlso lb.Equals(MustLB) Then needHook = True

        ' Bars are spread evenly round the circle, e.g. 8 bars every 45°.
        Dim anglePer As Double = 360 / gs
        Dim oriSolidBH As Double = oriSolidClass.mTopH '原始实体最顶面的标高
        Dim oriSolidBL As Double = oriSolidClass.mBottomH '原始实体底面的标高
        Dim solidBH As Double = solidClass.mTopH '计算实体最顶面的标高
        Dim solidBL As Double = solidClass.mBottomH

        Dim extendLen As Double = bhc + GetAdjustSpaceSkinLen(hoopZJ, reinInfo.zj)  '曲柱中,判断里边向外扩展距离
        Dim oriTopObj As GraphicsBlock = Nothing, oriLowObj As GraphicsBlock = Nothing
        '根据底部和上部的支座面,生成扩展的实体.
        LayerObjectClass.GetExtenGraphy(oriSolidClass.mTopObj, extendLen, oriTopObj, True)
        LayerObjectClass.GetExtenGraphy(oriSolidClass.mLowObj, extendLen, oriLowObj, True)

        '转化为和实体一样的格式.
        Dim lowOriPoint As PointDouble = ComponentMath.GetOriginPtByMbr(oriLowObj.DblMbr)
        Dim lowRadius As Double = ComponentMath.GetRadiusByMbr(oriLowObj.DblMbr)
        Dim topOriPoint As PointDouble = ComponentMath.GetOriginPtByMbr(oriTopObj.DblMbr)
        Dim topRadius As Double = ComponentMath.GetRadiusByMbr(oriTopObj.DblMbr)

        Dim height As Double = solidBH - solidBL
        Dim cutSolid As Solid = solidClass.cutSolid
        Dim isTowardsDown As Boolean = False '是否钢筋向下.  钢筋的朝向. 用于后方计算板顶底筋.(2018.5.22)
        If Not Math.Abs(solidClass.cutSolid.Volume - solidClass.solid.Volume) < 0.01 Then
            isTowardsDown = True
        End If
        Dim rjTag As String = "曲柱"
        Dim bzclTag As String = "弯折"
        Dim rebarHook0 As RebarHookOrientation = RebarHookOrientation.Left
        Dim rebarHook1 As RebarHookOrientation = RebarHookOrientation.Right

        For index As Integer = 0 To gs - 1
            ' Matching angles on the bottom and top circles keep each bar in one radial plane.
            Dim tempBeglTrans As PointDouble = ComponentMath.GetExtendPt(lowOriPoint, index * anglePer, lowRadius)
            Dim tempEndlTrans As PointDouble = ComponentMath.GetExtendPt(topOriPoint, index * anglePer, topRadius)
            Dim tempBegXyz As XYZ = GraphicOperation.PointDoubleToXYZ(tempBeglTrans, oriSolidBL)
            Dim tempEndXyz As XYZ = GraphicOperation.PointDoubleToXYZ(tempEndlTrans, oriSolidBH)
            Dim tempLine As XYZ = tempEndXyz - tempBegXyz
            Dim dChangeToZThick As Double = Math.Abs(Math.Cos(tempLine.AngleTo(XYZ.BasisZ)))
            ' The start raise, the support-top substitution, the end pull-down and the in-solid
            ' test follow the rectangular version.
            Dim leftEdgeExtend As Double = solidBL - oriSolidBL + bhc '将内部的点，向上延伸一定距离。
            Dim mobj As GraphicsClass = Nothing
            If leftEdgeExtend > 0 Then
                If isTowardsDown AndAlso IdentifyMinDistBoard(tempBegXyz, listAimsPg, mobj) Then  '获取端泵 2017.11.13
                    leftEdgeExtend = mobj.topHeight - oriSolidBL + bhc
                End If
                tempBegXyz = ThreeDCalcClass.GetExpendPt(tempBegXyz, tempLine, Unit.CovertToYC(leftEdgeExtend / dChangeToZThick))
            End If
            leftEdgeExtend = oriSolidBH - solidBH + qbjl
            If leftEdgeExtend > 0 Then
                tempEndXyz = ThreeDCalcClass.GetExpendPt(tempEndXyz, -tempLine, Unit.CovertToYC(leftEdgeExtend / dChangeToZThick))
            End If
            '删除与计算实体不相交的面. 比如对在墙中的p_qz002 立柱时. 端面过长. 但端柱时. 段面过短. 会将起步距下的钢筋仍算入
            '会发生起步距下没有筋的情况.
            If GraphicOperation.WhetherTheXyzIsInSolid(tempEndXyz, cutSolid, XYZ.BasisZ, height) = False Then Continue For

            ' Plan direction from the bar toward the centre; it orients both the anchorage and the
            ' end bend inward.
            Dim vectLine As XYZ = New XYZ(lowOriPoint.X - tempBeglTrans.X, lowOriPoint.Y - tempBeglTrans.Y, 0)  '取0,对后方各值没有影响.
            Dim tempXyz As XYZ = Nothing

            '将起步点Z的坐标降到最低. 计算与底部重合区域的边界交点. 与起始点的连线. 新起始点 到 切断面边缘交点 延线扩展bhc. 与截面的交点<低截面不同. 并将高度降到
            If Not GraphicOperation.WhetherTheXyzIsInSolid(tempBegXyz, cutSolid, XYZ.BasisZ, height) Then
                '找布置的穿梁钢筋. 不管按板边剪切的规则. 2018.02.26
                Dim nextXyz2 As XYZ = GraphicOperation.GetTheClosestIntersection(Line.CreateBound(tempBegXyz, tempEndXyz), cutSolid)
                ' Same start correction as the rectangular case: parallel gives a moved start,
                ' otherwise a three-point bar with a bend.
                If Not ThreeDCalcClass.IsXYZDblNothing(nextXyz2) Then
                    tempXyz = ThreeDCalcClass.GetExpendPt(nextXyz2, tempLine, Unit.CovertToYC(bhc / dChangeToZThick))
                    Dim nextXyz3 As New XYZ(tempXyz.X, tempXyz.Y, tempBegXyz.Z)  '上部的相交点,其中X.Y 坐标取首个相交点.
                    If ThreeDCalcClass.IsSameXYZ(tempXyz, nextXyz3) Then
                        tempXyz = Nothing
                    Else
                        Dim tempVect2 As XYZ = tempXyz - nextXyz3 '首个相交点与第二个相交点 与tempLine 呈现是否顺/逆
                        Dim tempAngle As Double = ThreeDCalcClass.Get3DTwoLineAngle(tempVect2, tempLine) '夹角.
                        If tempAngle = 0 OrElse tempAngle = 180 Then '已经在起始点之上. 逆向.
                            tempBegXyz = tempXyz
                            tempXyz = Nothing
                        Else
                            '顺向但是这里.退过头了.
                            tempBegXyz = nextXyz3
                            tempLine = tempXyz - tempBegXyz
                        End If
                    End If
                End If
            End If

            Dim begEndRDNHL As RvtNodeExpressClass = Nothing  '起步点
            If listAimsPg IsNot Nothing Then
                SetNodeValueOfRectPier(zj, lb, bhc, -tempLine, -vectLine, tempBegXyz, begEndRDNHL)
            End If

            If ThreeDCalcClass.IsSameXYZ(tempBegXyz, tempEndXyz) Then Continue For '曲柱末尾重合,不计算.
            Dim ttExp As RvtNodeExpressClass = CalcTopWzNode(tempEndXyz, zj, vectLine)  '末尾点.布置曲柱信息

            Dim listCirclePts As New List(Of XYZ) '曲柱平面中的点
            Dim mergeGS As Integer = 0
            Dim mergejs As String = ""
            Dim mergegszj As String = ""
            listCirclePts.Add(tempBegXyz)
            If Not ThreeDCalcClass.IsXYZDblNothing(tempXyz) Then
                listCirclePts.Add(tempXyz)
                mergeGS = 1
            End If
            listCirclePts.Add(tempEndXyz)
            SetRebarJSS(listCirclePts, mergejs, mergegszj, reinInfo, begEndRDNHL, ttExp)
            CalcNewRebar(gjxx, bzclTag, bzclTag, zj, lb, ClassName, ClassName, reinInfo.djType, listCirclePts, mergejs, mergegszj, reinInfo.barType, 1, "", additionalBendFeet, Nothing, needHook, rjTag, rjTag, RebarStyle.Standard, rebarHook0, rebarHook1, True, Nothing, False) '曲柱.
        Next

    End Sub

    ''' <summary>
    ''' 数组向后移
    ''' </summary>
    ''' <param name="gsArr"> 包含起步距的钢筋数</param>
    ''' <remarks></remarks>
    Private Sub MoveArrNext(ByRef gsArr() As Integer)
        ' Rotates the counts one place to the right: {a,b,c,d} becomes {d,a,b,c}, e.g. {3,3,2,2}
        ' becomes {2,3,3,2}. The caller's array is replaced through ByRef.
        Dim zsTemp() As Integer = gsArr
        ReDim gsArr(zsTemp.Length - 1) '重新定义
        For index2 As Integer = 0 To zsTemp.Count - 1
            If index2 + 1 = zsTemp.Count Then '如果加到最后 , 取得第一个.
                gsArr(0) = zsTemp(index2)
            Else
                gsArr(index2 + 1) = zsTemp(index2)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 将钢筋根数分配给四个边.
    ''' </summary>
    ''' <param name="gs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetCjDistribution(ByVal gs As Integer) As Integer()
        ' Each face gets an equal share, and the first faces get one extra each for the remainder.
        ' Example: 10 gives {3,3,2,2}; 3 gives {1,1,1,0}.
        Dim per As Integer = CInt(Math.Floor(gs / 4)) '基础数目
        Dim remainder As Integer = gs Mod 4 '余数
        Dim reArr() As Integer = {per, per, per, per}
        For i As Integer = 1 To remainder
            reArr(i - 1) += 1
        Next
        Return reArr
    End Function

    ''' <summary>
    ''' 获取与平面相交的面集.添加拼接
    ''' </summary>
    ''' <param name="cutSolid">需要做平面相交的实体</param>
    ''' <param name="cutPlane">相交的平面</param>
    ''' <param name="tempZ">所在实体的高度</param>
    ''' <param name="zj">箍筋直径</param>
    ''' <param name="listCurve">获取到的相交曲线</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCutHoopCurves(ByVal cutSolid As Solid, ByVal cutPlane As Plane, ByVal tempZ As Double, ByVal zj As Double, ByRef listCurve As List(Of Curve), ByRef newObj As GraphicsBlock) As Boolean
        listCurve = Nothing
        newObj = Nothing
        ' Slices the solid with the plane; if slicing fails, it returns False with both outputs
        ' Nothing.
        If Not GraphicOperation.GetObjFromCutSolidWithPlane(cutSolid, cutPlane, newObj) Then Return False '获取与平面相交的面集. 取逆时针最大面集的多边形
        Dim ptsGraphy1 As GraphicsBlock = Nothing
        Dim jmType As String = SameGraphyClass.GetJMType(newObj)
        Dim ptsGraphy2 As GraphicsBlock = Nothing
        ' Circular sections are offset by cover plus half the bar diameter and then merged. Other
        ' sections are merged first, newObj is replaced by the merged outline, and then it is
        ' offset. Cover 25 and bar 20 give an offset of 35.
        If jmType.Equals("圆形") Then
            LayerObjectClass.GetExtenGraphy(newObj, CDbl(bhc + zj / 2.0), ptsGraphy2, True)
            LayerObjectClass.UionObjToUnion(ptsGraphy2, ptsGraphy2)
        Else
            LayerObjectClass.UionObjToUnion(newObj, ptsGraphy1)
            newObj = ptsGraphy1
            LayerObjectClass.GetExtenGraphy(ptsGraphy1, CDbl(bhc + zj / 2.0), ptsGraphy2, True)
        End If

        If ptsGraphy2 Is Nothing Then Return False
        ' Curves are built at tempZ; no curves returns False.
        GraphicOperation.ConstructObjLineToCurve1(ptsGraphy2, tempZ, listCurve)
        If listCurve Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' 获取线段边缘的相对垂直面. 以及切断的斜度
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="Z"></param>
    ''' <param name="targetSolid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetEdgeFaceDipAngleSin(ByVal obj As GraphicsBlock, ByVal Z As Double, ByVal targetSolid As Solid) As Dictionary(Of Integer, Double)
        ' For each edge segment of the union outline, finds how far the solid face behind it
        ' leans. It stores the cosine of that lean to vertical, keyed by the segment's 1-based
        ' index.
        Dim reArr As New Dictionary(Of Integer, Double)
        '遍历线段边缘，获取垂直的面和面的倾斜度
        For i As Integer = 1 To DirectCast(obj, UnionBlock).data.Count
            Dim tempObj As GraphicsBlock = DirectCast(obj, UnionBlock).data(i)
            Dim perpend1 As PointDouble = New PointDouble()
            Dim perpend2 As PointDouble = New PointDouble()
#Region "获取线段两边边缘点"
            ' A point 50 out on each side of the segment midpoint (or the arc midpoint) gives a
            ' short horizontal probe crossing the face.
            If TypeOf tempObj Is PolyLineBlock Then
                Dim begPt As PointDouble = New PointDouble()
                Dim endPt As PointDouble = New PointDouble()
                tempObj.GetBegEndPoint(begPt, endPt)
                Dim pAngle As Double = ComponentMath.GetLineAngle(endPt, begPt)
                Dim ext As PointDouble = New PointDouble((begPt.X + endPt.X) / 2.0, (begPt.Y + endPt.Y) / 2.0)
                perpend1 = ComponentMath.GetExtendPt(ext, pAngle + 90, 50)
                perpend2 = ComponentMath.GetExtendPt(ext, pAngle - 90, 50)
            ElseIf TypeOf tempObj Is ArcBlock Then
                Dim tempObj2 As ArcBlock = DirectCast(tempObj, ArcBlock)
                Dim lowOriPoint As PointDouble = ComponentMath.GetOriginPtByMbr(tempObj2.DblMbr)
                Dim lowRadius As Double = ComponentMath.GetRadiusByMbr(tempObj2.DblMbr)
                Dim begAngle As Double = 360 - tempObj2.EndAng
                Dim endAngle As Double = 360 - tempObj2.StartAng
                Dim angle1 As Double = Math.Abs(begAngle - endAngle)
                Dim ext3 As PointDouble = ComponentMath.GetExtendPt(lowOriPoint, (begAngle + endAngle) / 2.0, lowRadius)
                Dim perpend3 As Double = ComponentMath.GetLineAngle(ext3, lowOriPoint)
                perpend1 = ComponentMath.GetExtendPt(ext3, perpend3 + 90, 50)
                perpend2 = ComponentMath.GetExtendPt(ext3, perpend3 - 90, 50)
            End If
#End Region
#Region "获取两个相关的相交线段"
            Dim begPt1 As XYZ = TransformCx2DAndRvt.PointDoubleToXYZ(perpend1, Z * 304.8)
            Dim endPt1 As XYZ = TransformCx2DAndRvt.PointDoubleToXYZ(perpend2, Z * 304.8)

            ' The first hits at the probe height and 15 mm higher, or lower if the upper probe
            ' misses, are two points on the same face; their difference is the face's slope
            ' direction. 15 / 304.8 is 15 mm in feet.
            Dim listXyz1 As List(Of XYZ) = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(begPt1, endPt1), targetSolid)
            If listXyz1 Is Nothing OrElse listXyz1.Count = 0 Then Continue For
            Dim begPt2 As XYZ = ThreeDCalcClass.GetExpendPt(begPt1, XYZ.BasisZ, 15 / 304.8)
            Dim endPt2 As XYZ = ThreeDCalcClass.GetExpendPt(endPt1, XYZ.BasisZ, 15 / 304.8)
            Dim listXyz2 As List(Of XYZ) = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(begPt2, endPt2), targetSolid)
            If listXyz2 Is Nothing OrElse listXyz2.Count = 0 Then
                Dim begPt3 As XYZ = ThreeDCalcClass.GetExpendPt(begPt1, -XYZ.BasisZ, 15 / 304.8)
                Dim endPt3 As XYZ = ThreeDCalcClass.GetExpendPt(endPt1, -XYZ.BasisZ, 15 / 304.8)
                listXyz2 = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(begPt3, endPt3), targetSolid)
            End If

            If listXyz2 Is Nothing OrElse listXyz2.Count = 0 Then Continue For
#End Region
            ' The direction is flipped to point up, and the stored value is the cosine of its
            ' angle to vertical. A vertical face gives 1, and a face leaning 30° gives about
            ' 0.866. Segments whose probes miss are left out of the result.
            Dim lineVector As XYZ = (listXyz1(0) - listXyz2(0)).Normalize
            If lineVector.Z < 0 Then lineVector = -lineVector
            Dim dipAngle As Double = ThreeDCalcClass.Get3DTwoLineAngle(lineVector, XYZ.BasisZ)
            Dim angleSin As Double = Math.Cos(dipAngle / 180 * Math.PI)
            reArr.Add(i, angleSin)
        Next

        Return reArr
    End Function

    ''' <summary>
    ''' 根据线段边缘，获取扩展后的线段
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="defaultBHC"></param>
    ''' <param name="dic"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetExtendGraphy(ByVal obj As GraphicsBlock, ByVal defaultBHC As Double, ByVal dic As Dictionary(Of Integer, Double)) As GraphicsBlock
        ' Each segment is drawn as a band twice its cover wide; where a lean cosine is known, the
        ' cover becomes cover/cos. Cover 25 and cosine 0.5 give 50, drawn 100 wide.
        Dim gba As New GraphicsBlockDataClass
        For i As Integer = 1 To DirectCast(obj, UnionBlock).data.Count
            Dim tempObj As GraphicsBlock = DirectCast(obj, UnionBlock).data(i)
            Dim tempBHC As Double = defaultBHC
            If dic.ContainsKey(i) Then
                tempBHC = defaultBHC / dic(i)
            End If
            If TypeOf tempObj Is PolyLineBlock Then
                Dim begPt As PointDouble = New PointDouble
                Dim endPt As PointDouble = New PointDouble
                tempObj.GetBegEndPoint(begPt, endPt)
                gba.DrawLine(begPt, endPt, i, tempBHC * 2)
            ElseIf TypeOf tempObj Is ArcBlock Then
#Region "计算圆弧"
                Dim tempObj2 As ArcBlock = DirectCast(tempObj, ArcBlock)
                Dim lowOriPoint As PointDouble = ComponentMath.GetOriginPtByMbr(tempObj2.DblMbr)
                Dim lowRadius As Double = ComponentMath.GetRadiusByMbr(tempObj2.DblMbr)
                Dim begAngle As Double = 360 - tempObj2.EndAng
                Dim endAngle As Double = 360 - tempObj2.StartAng
                gba.DrawArc(lowOriPoint, lowRadius, begAngle, endAngle, i, tempBHC * 2)
#End Region
            End If
        Next

        ' The closed-area search takes the first largest closed region, rebuilds it as an area
        ' outline and converts it to ordered union form.
        Dim cmc As New CloseClassNew
        Dim closeArr() As Collection = Nothing
        Dim areaArr() As Collection = Nothing
        cmc.SetData(gba.Tkeylist, gba.BlockInfoDic)
        cmc.GetMaxCloseArea(closeArr, areaArr)
        Dim colClose As New Collection
        cmc.TransformIntOutClose(closeArr(0), areaArr(0), colClose, True, 0.0)

        '构建实体名称.
        Dim unionObj As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(colClose)
        GraphyShowClass.TestShowGraphy({unionObj})
        Dim unionTrans As UnionBlock = LayerObjectClass.UnionTransOrderUnion1(unionObj)

        Return unionTrans
    End Function

    ''' <summary>
    ''' 计算矩形柱子的抗震直锚
    ''' </summary>
    ''' <param name="solidClass"></param>
    ''' <param name="oriSolidClass"></param>
    ''' <param name="barStyle">钢筋的信息,是"直锚"还是“弯锚”</param>
    ''' <param name="hoopZj"></param>
    ''' <remarks></remarks>
    Private Sub CalcRectHookOfPier(ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal barStyle As String, ByRef hoopZj As Double)
        Dim gjxx As String = ""
        Dim zs As String = ""
        ' Bent anchorage or downward bars read the "框架梁上部贯通筋信息" info with "上部弯折值"; otherwise
        ' "柱顶部主筋信息" with "下部弯折值".
        If barStyle.Contains("弯锚") OrElse Not IsPierTowardsUp Then
            gjxx = GetValueByName("框架梁上部贯通筋信息")
            zs = GetValueByName("上部弯折值")
        Else
            gjxx = GetValueByName("柱顶部主筋信息")
            zs = GetValueByName("下部弯折值")
        End If
        Dim objPs() As PointDouble = Nothing
        ' Cut-solid height, the length over which the hoop layers are spread.
        Dim len As Double = Math.Abs(solidClass.mTopH - solidClass.mBottomH)
        '获取原始计算的对象集
        If Not IsPierTowardsUp Then
            objPs = GraphicOperation.GraphyTransOrderPs(oriSolidClass.mLowObj) '获取面的顶点集。
        Else
            objPs = GraphicOperation.GraphyTransOrderPs(oriSolidClass.mTopObj)
        End If
        ArrangeHookRebarOfRectPier(gjxx, zs, solidClass, oriSolidClass, objPs, len, hoopZj)
    End Sub

    ''' <summary>
    ''' 布置矩形柱的端部锚固
    ''' </summary>
    ''' <param name="gjxx">钢筋信息</param>
    ''' <param name="zs">支数,支座中一边有锚固几根</param>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <param name="objPs">未排序的立柱对象集</param>
    ''' <param name="len">立柱长度</param>
    ''' <param name="hoopZj">锚固的箍筋直径</param>
    ''' <remarks></remarks>
    Private Sub ArrangeHookRebarOfRectPier(ByVal gjxx As String, ByVal zs As String, ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal objPs() As PointDouble, ByVal len As Double, ByRef hoopZj As Double)
        If String.IsNullOrWhiteSpace(gjxx) Then Exit Sub
        ' The setting value goes in as text, and AnalyzeRebarInfo replaces it with the evaluated
        ' start distance, read later with CDbl.
        Dim qbjl As String = GetCalcSetValueByName("起步距方式")
        Dim additionalBendFeet As Double = 0.0 '附加弯折
        Dim reinInfo As ReinInfoAnalyClass = Nothing '钢筋相关参数
        Dim remainGJ As RemainGjClass = Nothing   '剩余钢筋
        ' False when the info is missing or the length left after two start distances is not
        ' positive; then nothing is placed and hoopZj is unchanged.
        If Not AnalyzeRebarInfo(bhc, gjxx, len, qbjl, reinInfo, additionalBendFeet, remainGJ, 2.0) Then Exit Sub
        Dim zj As Double = reinInfo.zj
        Dim JM As Double = reinInfo.JM
        Dim lb As String = reinInfo.lb
        Dim gs As Integer = reinInfo.gs
        ' The hoop diameter is handed back so the side bars can clear it.
        hoopZj = zj
        ' The first layer sits one start distance above the cut bottom.
        Dim orgZ As Double = solidClass.mBottomH + CDbl(qbjl)
        Dim cutSolid As Solid = solidClass.cutSolid
        ' zs such as "4*3" yields tie counts {2,1}; anything else gives Nothing and no ties.
        Dim isSetZsGS() As Integer = AnalyzeOfHookRebar(zs)
        Dim list_mZsPara As CapCalcParaClass = Nothing '横向锚固的相关参数
        Dim list_mZsPara2 As CapCalcParaClass = Nothing '纵向锚固的相关参数
        If Not isSetZsGS Is Nothing Then
            PreParaZsValue(objPs, isSetZsGS, oriSolidClass, list_mZsPara, list_mZsPara2)
        End If

        Dim brTag As String = "端部"
        Dim bzclTag As String = "弯折"
        Dim barStyle As RebarStyle = RebarStyle.Standard
        Dim rebarHookO0 As RebarHookOrientation = RebarHookOrientation.Left
        Dim rebarHookO1 As RebarHookOrientation = RebarHookOrientation.Left

        For index As Integer = 0 To gs - 1
            ' Layer offset from the shared layout helper, driven by index, count, diameter,
            ' spacing and the remainder data.
            Dim extendLenMove As Double = RemainGjClass.CalcLayoutMoveLen(index, gs, reinInfo.zj, additionalBendFeet, remainGJ)
            Dim tempZ As Double = orgZ + extendLenMove
            Dim rPts As List(Of XYZ) = Nothing
            ' Outline corners lifted to the layer height define the slicing plane.
            GraphicOperation.PointArrayToListXyz(objPs, tempZ, rPts)
            Dim tPlane As Plane = GraphicOperation.CreatePlaneByXyz(rPts)
            Dim rCurve As List(Of Curve) = Nothing
            Dim resultObj As GraphicsBlock = Nothing
            ' Layers whose slice gives no curves are skipped.
            If Not GetCutHoopCurves(cutSolid, tPlane, tempZ, zj, rCurve, resultObj) Then  '获取与端部面相交的截面线
                Continue For
            End If

            If rCurve Is Nothing Then Continue For
            '计算矩形柱的横向锚固.
            Dim br As String = ""
            Dim brLb As String = "箍筋"
            ' Each curve's length in mm plus a diameter-based correction that depends on its
            ' neighbours is rounded, and the lengths are joined with "+", e.g. "540+360+540".
            For index1 As Integer = 0 To rCurve.Count - 1
                Dim lastCurve As Curve = If(index1 > 0, rCurve(index1 - 1), Nothing)
                Dim tempCurve As Curve = rCurve(index1)
                Dim nextCurve As Curve = If(index1 < rCurve.Count - 1, rCurve(index1 + 1), Nothing)
                Dim resize As Double = GetRVTResize(reinInfo.lb, reinInfo.zj, tempCurve, lastCurve, nextCurve)
                Dim tempLen As Double = Math.Round((tempCurve.Length * 304.8 + resize))
                br &= tempLen & "+"
            Next
            br = br.TrimEnd("+"c)

            Dim jmType As String = SameGraphyClass.GetJMType(resultObj)
            ' A circular section replaces the text with a diameter formula built from the "箍筋半径"
            ' setting and stores "多边形" as the category; the curves are lengthened by that
            ' anchorage.
            If GraphicOperation.IsSameCenterOfCircle(resultObj) Then
                Dim radius As Double = Math.Round(ComponentMath.GetRadiusByMbr(resultObj.DblMbr))
                Dim dPara As String = CType(CElem, CElement).GetCalcSetValueByName("箍筋半径")
                Dim rslt As JssResult = CalcFormulaValue(dPara, New JssMapData(False), zj, lb, tqd, kzdj, djjtmjbfl)
                br = "D" & radius & "*Π+" & bhc & "-" & rslt.Express
                brLb = "多边形"
                CircleCurvesAddAnchorLen(rslt, rCurve)
            ElseIf jmType = "矩形" Then
                Dim long1 As Double = Math.Round(DirectCast(resultObj, UnionBlock).data(1).CalcLen)
                Dim wide1 As Double = Math.Round(DirectCast(resultObj, UnionBlock).data(2).CalcLen)
                If wide1 > long1 Then
                    Dim tempD As Double = wide1
                    wide1 = long1
                    long1 = tempD
                End If

                br = "b/2+" & long1 & "-" & bhc & "+" & wide1 & "-" & bhc & "*2"
                brLb = "箍筋"
            End If

            CalcNewRebar(gjxx, bzclTag, bzclTag, zj, lb, ClassName, ClassName, reinInfo.djType, Nothing, br, brLb, reinInfo.barType, 1, "", additionalBendFeet, XYZ.BasisZ, True, brTag, brTag, barStyle, rebarHookO0, rebarHookO1, False, rCurve, False)

            ' Tie parameters are recomputed against the bounding rectangle of this layer's
            ' section, so ties follow a tapered column.
            Dim curObjPs() As PointDouble = GraphicOperation.GetMbrPts(GraphicOperation.GetObjMbr(resultObj))
            If Not list_mZsPara Is Nothing Then
                Dim maincalcA As CapCalcParaClass = GetNewCalcPara(curObjPs, list_mZsPara)
                ArrangeTieHoopRebar(maincalcA, tempZ, solidClass, reinInfo, barStyle, rebarHookO0, rebarHookO1)
            End If
            If list_mZsPara2 IsNot Nothing Then
                Dim maincalcB As CapCalcParaClass = GetNewCalcPara(curObjPs, list_mZsPara2)
                ArrangeTieHoopRebar(maincalcB, tempZ, solidClass, reinInfo, barStyle, rebarHookO0, rebarHookO1)
            End If

        Next
    End Sub

    ''' <summary>
    ''' 添加矩形立柱的端部锚固
    ''' </summary>
    ''' <param name="mainCalc">计算相关的参数.</param>
    ''' <param name="tempZ">所在的高度 Z 值</param>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="reinInfo">钢筋相关参数</param>
    ''' <param name="barStyle">钢筋形状</param>
    ''' <param name="sHooko">起始弯钩的朝向</param>
    ''' <param name="eHooko">末尾弯钩的朝向</param>
    ''' <remarks></remarks>
    Private Sub ArrangeTieHoopRebar(ByVal mainCalc As CapCalcParaClass, ByVal tempZ As Double, ByVal solidClass As SolidParaClass, ByVal reinInfo As ReinInfoAnalyClass, ByVal barStyle As RebarStyle, ByVal sHooko As RebarHookOrientation, ByVal eHooko As RebarHookOrientation)
        ' Each tie line is offset index*len from the base segment along mAng, then stretched well
        ' past both ends so it crosses the whole solid.
        Dim gs As Integer = mainCalc.gs
        Dim mAng As Double = mainCalc.mAng
        Dim len As Double = mainCalc.len
        Dim gjxx As String = reinInfo.gjxx
        Dim zj As Double = reinInfo.zj
        Dim lb As String = reinInfo.lb
        Dim brTag As String = "端部"
        Dim tagTxt As String = "锚固部位"
        For index As Integer = 1 To mainCalc.gs
            Dim objPt1 As PointDouble = ComponentMath.GetExtendPt(mainCalc.objPs(0), mAng, index * len)
            Dim objPt2 As PointDouble = ComponentMath.GetExtendPt(mainCalc.objPs(1), mAng, index * len)
            Dim xAngle As Double = ComponentMath.GetLineAngle(objPt2, objPt1)
            ' The stretch is len*(gs+10) on each side, e.g. spacing 200 with 2 ties extends 2400
            ' both ways.
            objPt1 = ComponentMath.GetExtendPt(objPt1, xAngle + 180, len * (gs + 10))
            objPt2 = ComponentMath.GetExtendPt(objPt2, xAngle, len * (gs + 10))
            Dim xyz1 As XYZ = GraphicOperation.PointDoubleToXYZ(objPt1, tempZ)
            Dim xyz2 As XYZ = GraphicOperation.PointDoubleToXYZ(objPt2, tempZ)
            Dim tempvectorXy As XYZ = xyz2 - xyz1
            Dim listXyz As Dictionary(Of Double, XYZ) = GraphicOperation.GetIntersectionOfCurveToSolid(Line.CreateBound(xyz1, xyz2), solidClass.cutSolid)
            ' An odd number of hits means the line grazed an edge; such lines are skipped.
            If listXyz Is Nothing OrElse listXyz.Count = 0 OrElse listXyz.Count Mod 2 = 1 Then Continue For
            Dim listPts() As PtClass = SortBegAndEnd(xyz1, listXyz)
            ' Hits are paired in order along the line, and each pair is one span inside the solid.
            For ii As Integer = 0 To listPts.Length - 1 Step 2
                Dim tPt1 As PtClass = listPts(ii)
                Dim tPt2 As PtClass = listPts(ii + 1)
                ' Spans shorter than twice the cover plus 25 are too short for a tie, e.g. under
                ' 75 with cover 25.
                If ThreeDCalcClass.CalcDistance(tPt1.xyz, tPt2.xyz) < 2 * bhc + 25 Then Continue For

                ' Ends move inward by the cover divided by the face's lean cosine, converted to
                ' feet.
                xyz1 = ThreeDCalcClass.GetExpendPt(tPt1.xyz, tempvectorXy, bhc / GetPfDicCosValue(tPt1.no, solidClass.pfDic) / 304.8)
                xyz2 = ThreeDCalcClass.GetExpendPt(tPt2.xyz, -tempvectorXy, bhc / GetPfDicCosValue(tPt2.no, solidClass.pfDic) / 304.8)

                Dim tempLines As New List(Of XYZ)
                tempLines.Add(xyz1)
                tempLines.Add(xyz2)
                ' The rounded span length is the tie's length text.
                Dim reinLenTxt As String = Math.Round(ThreeDCalcClass.CalcDistance(xyz1, xyz2))
                Dim brLb As String = "箍筋"
                CalcNewRebar(gjxx, tagTxt, tagTxt, zj, lb, ClassName, ClassName, reinInfo.djType, tempLines, reinLenTxt, brLb, reinInfo.barType, 1, "", len, XYZ.BasisZ, True, brTag, brTag, barStyle, sHooko, eHooko, False, Nothing, True)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Face cosine for face number no, or 1.0 when the face is not in the dictionary, so the cover
    ''' is then applied unscaled.
    ''' </summary>
    Private Function GetPfDicCosValue(ByVal no As Integer, ByVal pfDic As Dictionary(Of Integer, SolidFaceParaClass)) As Double
        Dim sfpClass As SolidFaceParaClass = Nothing
        pfDic.TryGetValue(no, sfpClass)
        Dim leng As Double = 1.0
        If Not sfpClass Is Nothing Then leng = sfpClass.cosValue
        Return leng
    End Function

    ''' <summary>
    ''' 计算矩形柱的x.Y方向钢筋
    ''' </summary>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <param name="hoopZJ">锚固的箍筋直径</param>
    ''' <remarks></remarks>
    Private Sub CalcXYRebarOfRectPier(ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal hoopZJ As Double)
        ' Two bar infos, one for each direction of the side bars.
        Dim xGJXX As String = GetValueByName("柱外侧钢筋1编号") '取得钢筋信息
        Dim yGJXX As String = GetValueByName("柱外侧钢筋2编号") '取得钢筋信息
        Dim xPara As CapCalcParaClass = Nothing
        Dim yPara As CapCalcParaClass = Nothing
        Dim boardEdge As GraphicsBlock = Nothing      '未被切除的面. 设置默认值.
        Dim topBoardEdge As GraphicsBlock = Nothing   '作为布置面的面. 设置默认值.
        Dim cutSolid As Solid = solidClass.cutSolid
        Dim topHeight As Double = 0
        Dim bottomHeight As Double = 0
        ' Top and bottom outlines of the cut solid; either may be Nothing.
        GraphicOperation.GetSolidTopAndDownGraphy(cutSolid, topBoardEdge, boardEdge, topHeight, bottomHeight)
        Dim lPts() As PointDouble = Nothing
        Dim tempBH As Double = 0
        Dim boardEdge2 As GraphicsBlock = Nothing '获取布置方向的边框(切除起步距的方向边缘线段）
        Dim boardDirectionEdge As GraphicsBlock = Nothing
        ' Downward bars work from a layer one cover below the cut top, using the original top
        ' outline, with the cut bottom as the far outline. Upward bars mirror this from the
        ' bottom.
        If Not IsPierTowardsUp Then
            tempBH = solidClass.mTopH - bhc
            lPts = GraphicOperation.GraphyTransOrderPs(oriSolidClass.oriTopObj) '获取面的顶点集。
            boardEdge2 = boardEdge
            boardDirectionEdge = topBoardEdge
        Else
            tempBH = solidClass.mBottomH + bhc
            lPts = GraphicOperation.GraphyTransOrderPs(oriSolidClass.oriLowObj) '获取面的顶点集。
            boardEdge2 = topBoardEdge
            boardDirectionEdge = boardEdge
        End If
        Dim gslenList As New List(Of Double)
        ' Rounded lengths of the reference outline's first and second edges.
        Dim length1 As Double = Math.Round(ComponentMath.CalcDistance(lPts(0), lPts(1)))
        Dim length2 As Double = Math.Round(ComponentMath.CalcDistance(lPts(1), lPts(2)))
        ' With a far outline, both outlines set the parameters. Otherwise the cut solid is sliced
        ' at the working height, and the parameters are rebased on that slice.
        If Not boardEdge2 Is Nothing Then
            Dim lPts2() As PointDouble = GraphicOperation.GraphyTransOrderPs(boardEdge2)
            SetCalcParaOfXY1(length2, length1, lPts, lPts2, xPara, yPara)
            ' listSolid(0) is the same object Calc passed in as solidClass. gslenList collects
            ' each call's largest diameter, so the second direction is offset past the first.
            ArrangeNewMeshRebarOfRectPier(xGJXX, "xAxis", listSolid(0), xPara, hoopZJ, gslenList)
            ArrangeNewMeshRebarOfRectPier(yGJXX, "yAxis", listSolid(0), yPara, hoopZJ, gslenList)
        Else
            SetCalcParaOfXY(length2, length1, lPts, xPara, yPara)
            Dim boardEdge2a As GraphicsBlock = GraphicOperation.GetObjWithConstructPlane(solidClass.cutSolid, GraphicOperation.GetMbrToPs(boardDirectionEdge.DblMbr), tempBH)
            Dim boardEdge4() As PointDouble = GraphicOperation.GraphyTransOrderPs(boardEdge2a) '获取面的顶点集。
            xPara = GetNewCalcPara(boardEdge4, xPara)
            yPara = GetNewCalcPara(boardEdge4, yPara)
            ArrangeNewMeshRebarOfRectPier1(xGJXX, "xAxis", listSolid(0), xPara, hoopZJ, gslenList)
            ArrangeNewMeshRebarOfRectPier1(yGJXX, "yAxis", listSolid(0), yPara, hoopZJ, gslenList)
        End If
    End Sub

    ''' <summary>
    ''' Sum of all earlier diameters plus half the last, computed only when GJSFBR is on. Example:
    ''' {20, 16} gives 20 + 8 = 28; {20} gives 10.
    ''' </summary>
    Private Function GetAdjustZJ(ByVal listZJ As List(Of Double)) As Double
        Dim reZ As Double = 0
        If RebarEngine.PubModule.CalDoc.PrjMgr.GJSFBR Then
            For index As Integer = 0 To listZJ.Count - 1
                Dim tempZJ As Double = listZJ(index)
                If index = listZJ.Count - 1 Then
                    reZ += tempZJ / 2.0
                Else
                    reZ += tempZJ
                End If
            Next
        End If
        Return reZ
    End Function

    ''' <summary>
    ''' 布置矩形柱的双层筋 2017.08.07(最新版)
    ''' </summary>
    ''' <param name="gjxx"></param>
    ''' <param name="gjName"></param>
    ''' <param name="solidClass"></param>
    ''' <param name="mainCalc"></param>
    ''' <remarks></remarks>
    Private Sub ArrangeNewMeshRebarOfRectPier(ByVal gjxx As String, ByVal gjName As String, ByVal solidClass As SolidParaClass, ByVal mainCalc As CapCalcParaClass, ByVal hoopZJ As Double, ByRef listZJ As List(Of Double))
        If String.IsNullOrWhiteSpace(gjxx) Then Exit Sub

        '注 在结构中,标高可以作为管理数据. 如果是梁柱交叉 梁遇到柱,则不写点的标高. 否则,只需要比较第一个或者最后一个标高是否与 梁板高度一致
        Dim allGS As Double = 0
        Dim sp As String = bhc '剩余空格
        Dim reinInfo1 As ReinInfoAnalyClass = Nothing, reinInfo2 As ReinInfoAnalyClass = Nothing

        ' Info of the form "a;b" is split, and bars alternate between the two; a single info is
        ' used for both.
        If gjxx.Contains(";") Then   '如果有两类筋
            Dim gjxx1 As String = ""
            Dim gjxx2 As String = ""
            ReinInfoAnalyClass.SplitRebarInfo(gjxx, gjxx1, gjxx2)
            reinInfo1 = AnalyRebarInfo(gjxx1)
            reinInfo2 = AnalyRebarInfo(gjxx2)
        Else
            reinInfo1 = AnalyRebarInfo(gjxx)
            reinInfo2 = reinInfo1
        End If
        ' The first info's JM is the spacing basis for all three segments.
        allGS = CInt(reinInfo1.JM)
        ' The larger diameter of the pair is recorded for the offset of later directions.
        Dim maxZJ As Double = Math.Max(reinInfo1.zj, reinInfo2.zj)
        listZJ.Add(maxZJ)
        Dim adjustZJ As Double = GetAdjustZJ(listZJ)
        Dim jss() As Double = {bhc, bhc}
        ' The layout is split into three segments from lenArr: two end pieces and the middle. An
        ' end count is (piece − cover − JM)/JM at the "jmaxB1" precision, and its spacing is the
        ' piece length over count+1.
        Dim ColYQpS As Double = SetNumericalValueByPrecision("jmaxB1", (mainCalc.lenArr(0) - bhc - allGS) / allGS)
        Dim XGS As Double = Math.Round(mainCalc.lenArr(0) / (ColYQpS + 1))
        Dim ColYQpS2 As Double = SetNumericalValueByPrecision("jmaxB1", (mainCalc.lenArr(2) - bhc - allGS) / allGS)
        Dim XGS2 As Double = Math.Round(mainCalc.lenArr(2) / (ColYQpS2 + 1))
        '纵，则优先计算两端边距bhc，再计算中间部分
        Dim leng1 As Double = jss(0) + jss(1)
        ' The middle count is (middle − 2·cover)/JM to two decimals, and its spacing divides the
        ' same length by count−1. Example: middle 400, cover 25 and JM 100 give 3.5, then
        ' round(350/2.5) = 140.
        Dim specZs As Double = SetNumericalValueByPrecision("0.##", (mainCalc.lenArr(1) - leng1) / allGS)
        Dim YGS As Double = Math.Round((mainCalc.lenArr(1) - leng1) / (specZs - 1))
        Dim realLenArr() As Double = {ColYQpS, specZs, ColYQpS2}
        ' Start offsets of the three segments along the layout direction; their spacings follow on
        ' the next line.
        Dim gsArr() As Double = {XGS, mainCalc.lenArr(0) + jss(0), mainCalc.lenArr(0) + mainCalc.lenArr(1) + XGS2}
        Dim yzg2() As Double = {XGS, YGS, XGS2}
        Dim pfDic As Dictionary(Of Integer, SolidFaceParaClass) = solidClass.pfDic
        Dim cutSolid As Solid = solidClass.cutSolid
        '-判断是端泵还是梁上柱
        Dim topZ As Double = solidClass.mTopH
        Dim bottomZ As Double = solidClass.mBottomH
        ' Height available for tracing bars along the faces, less cover at both ends.
        Dim tempSolidH As Double = topZ - bottomZ - 2 * bhc

        Dim maxTopZ As Double = 0
        Dim minbottomZ As Double = 0
        ' Outputs are assigned by position: maxTopZ receives the support-bottom extreme and
        ' minbottomZ the support-top extreme, highest for upward bars and lowest for downward.
        Dim bl As Boolean = GetAimsTopAndBottomHeight(listAimsPg, IsPierTowardsUp, maxTopZ, minbottomZ)

        Dim tempBottomZ As Double = 0 '计算起步距的最下面的标高
        ' Downward: the layer starts at the cut top, or at the lowest support bottom if that is
        ' lower, minus cover. Upward: at the cut bottom, or the highest support top if higher,
        ' plus cover. Example downward: top 3000, support bottom 2400, cover 25 give 2375 mm, then
        ' divided by 304.8 for feet.
        If Not IsPierTowardsUp Then '向下找最小值
            tempBottomZ = topZ  '在当前最下面的标高
            If bl AndAlso maxTopZ < tempBottomZ Then '
                tempBottomZ = maxTopZ
            End If
            tempBottomZ = (tempBottomZ - bhc) / 304.8
        Else '向上找
            tempBottomZ = bottomZ
            If bl AndAlso minbottomZ > tempBottomZ Then
                tempBottomZ = minbottomZ
            End If
            tempBottomZ = (tempBottomZ + bhc) / 304.8
        End If

        Dim objPs() As PointDouble = mainCalc.objPs
        Dim lineAngle As Double = ComponentMath.GetLineAngle(objPs(1), objPs(0))
        ' The base segment is stretched 200 beyond both ends so layout lines cross the whole
        ' solid.
        Dim objTempPoint1 As PointDouble = ComponentMath.GetExtendPt(objPs(0), lineAngle + 180, 200) '暂时
        Dim objTempPoint2 As PointDouble = ComponentMath.GetExtendPt(objPs(1), lineAngle, 200)
        Dim isAddHook As Boolean = False '是否添加弯钩
        Dim barStyle As RebarStyle = RebarStyle.Standard
        Dim rebarHook1 As RebarHookOrientation = RebarHookOrientation.Left
        Dim rebarHook2 As RebarHookOrientation = RebarHookOrientation.Left
        ' Total of the three counts, used to recognise the last bar.
        Dim allGJGS As Integer = CInt(realLenArr(0) + realLenArr(1) + realLenArr(2))
        Dim ttgs As Integer = 0
        For j As Integer = 0 To realLenArr.Length - 1
            Dim gsLenX As Double = gsArr(j)
            Dim countX As Integer = CInt(realLenArr(j))
            Dim gsLenY As Double = yzg2(j)
            Dim objPointX As PointDouble = ComponentMath.GetExtendPt(objTempPoint1, mainCalc.mAng, gsLenX)
            Dim objPointY As PointDouble = ComponentMath.GetExtendPt(objTempPoint2, mainCalc.mAng, gsLenX)

            For index As Integer = 0 To countX - 1
                ttgs = ttgs + 1
                Dim reinInfo As ReinInfoAnalyClass = Nothing
                ' ttgs runs across all segments, so the alternation between the two infos
                ' continues over segment boundaries.
                If ttgs Mod 2 = 1 Then '单数
                    reinInfo = reinInfo1
                Else
                    reinInfo = reinInfo2
                End If
                ' Once set, the hook flag stays True for the later bars of this call.
                If isHook AndAlso reinInfo.lb.Equals(MustLB) Then isAddHook = True
                '如果有三排梁，计算第二点时，应偏移箍筋直径。
                Dim extendLen As Double = index * gsLenY '箍筋偏移距离
                Dim spaceLen As Double = GetAdjustSpaceSkinLen(hoopZJ, reinInfo.zj) '隔筋偏移距离
                Dim extendMAX As Double = GetAdjustExtendSkinLen(hoopZJ, reinInfo.zj, bhc)
                ' The first bar is moved inward past the hoop, and the last one back by the same
                ' amount.
                If ttgs = 1 Then
                    extendLen += spaceLen
                ElseIf allGJGS = ttgs Then
                    extendLen -= spaceLen
                End If
                Dim pt1 As PointDouble = ComponentMath.GetExtendPt(objPointX, mainCalc.mAng, extendLen)
                Dim pt2 As PointDouble = ComponentMath.GetExtendPt(objPointY, mainCalc.mAng, extendLen)
                ' Both line ends sit at the working height, converted from mm to feet.
                Dim xyz1 As XYZ = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, tempBottomZ) '计算起步距后的实体对绘面.
                Dim xyz2 As XYZ = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, tempBottomZ)

                Dim vect1 As XYZ = xyz2 - xyz1
                Dim listPtsDict As Dictionary(Of Double, XYZ) = GraphicOperation.GetIntersectionOfCurveToSolid(Line.CreateBound(xyz1, xyz2), cutSolid)
                ' Odd hit counts mean a grazing line, which is skipped.
                If listPtsDict Is Nothing OrElse listPtsDict.Count = 0 OrElse listPtsDict.Count Mod 2 = 1 Then Continue For
                '将获取到的对象排序.
                Dim listPts() As PtClass = SortBegAndEnd(xyz1, listPtsDict)
                For ii As Integer = 0 To listPts.Length - 1 Step 2  '按要求是两个一组. 第一个. 第二个
                    Dim pairVect As XYZ = listPts(ii + 1).xyz - listPts(ii).xyz
                    Dim tPt1 As PtClass = listPts(ii)
                    Dim tPt2 As PtClass = listPts(ii + 1)
                    ' When a support end lies inside the column's span, both hit points are
                    ' snapped to the support face height, moving along the column face.
                    If Not IsPierTowardsUp AndAlso maxTopZ < topZ Then
                        tPt1 = Me.AdjustCoordinates(tPt1, pfDic) '修改坐标在实体表面上。
                        tPt2 = Me.AdjustCoordinates(tPt2, pfDic)
                    ElseIf IsPierTowardsUp AndAlso minbottomZ > bottomZ Then
                        tPt1 = Me.AdjustCoordinates(tPt1, pfDic) '修改坐标在实体表面上。
                        tPt2 = Me.AdjustCoordinates(tPt2, pfDic)
                    End If
                    ' Spans shorter than twice the end clearance plus 25 are skipped.
                    If ThreeDCalcClass.CalcDistance(tPt1.xyz, tPt2.xyz) < 2 * extendMAX + 25 Then
                        Continue For
                    End If
                    ' Ends move inward by the clearance divided by the face cosine.
                    xyz1 = ThreeDCalcClass.GetExpendPt(tPt1.xyz, vect1, extendMAX / pfDic(tPt1.no).cosValue / 304.8)
                    xyz2 = ThreeDCalcClass.GetExpendPt(tPt2.xyz, -vect1, extendMAX / pfDic(tPt2.no).cosValue / 304.8)
                    tPt1.xyz = xyz1
                    tPt2.xyz = xyz2
                    Dim nos() As Integer = {tPt1.no, tPt2.no}
                    ' Tracing uses the cover plus the accumulated diameter offset.
                    Dim bhc2 As Double = bhc + adjustZJ

                    Dim xyzTempArr() As XYZ = Nothing
                    ' From each end the bar is traced along the column faces. The begin side uses
                    ' its face and the layout direction, and the end side uses the reversed
                    ' direction.
                    Me.CalcCurvePt(xyz1, vect1, pfDic(tPt1.no), nos, tempSolidH, cutSolid, topZ / 304.8, bottomZ / 304.8, pfDic, bhc2, xyzTempArr)
                    nos = {tPt2.no, tPt1.no}
                    Dim zxyzArr() As XYZ = Nothing
                    Me.CalcCurvePt(xyz2, -vect1, pfDic(tPt2.no), nos, tempSolidH, cutSolid, topZ / 304.8, bottomZ / 304.8, pfDic, bhc2, zxyzArr)

                    Dim setDirection As Integer = 0
                    ' The begin and end traces are joined into one polyline; setDirection marks
                    ' the last begin point.
                    Dim tXyzList As List(Of XYZ) = Me.SetXyzSequence(xyzTempArr, zxyzArr, ii, reinInfo, False, setDirection)
                    If tXyzList.Count < 2 Then Continue For
                    Dim bbgLine1 As RvtNodeExpressClass = Nothing
                    Dim bbgLine2 As RvtNodeExpressClass = Nothing
                    ' With supports, both ends get anchorage nodes, and the list is rebuilt with
                    ' inset end points.
                    If Not listAimsPg Is Nothing Then
                        SetPierNodeValue(reinInfo.zj, reinInfo.lb, isAddHook, tPt1, tPt2, pfDic, tXyzList, setDirection, bbgLine1, bbgLine2, Nothing)
                    End If
                    Dim mergeJs As String = ""
                    Dim mergeGszj As String = ""
                    SetRebarJsJ(tXyzList, mergeJs, mergeGszj, setDirection, reinInfo, bbgLine1, bbgLine2)
                    Me.CalcNewRebar(reinInfo.gjxx, gjName, gjName, reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tXyzList, mergeJs, mergeGszj, reinInfo.barType, 1, "", gsLenY, Nothing, isAddHook, "曲柱", "曲柱", barStyle, rebarHook1, rebarHook2, False, Nothing, False)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' 计算到所在实体表面的点。
    ''' </summary>
    ''' <param name="node">点对象</param>
    ''' <param name="pfDic">面词典集</param>
    ''' <returns>点对象</returns>
    ''' <remarks></remarks>
    Private Function AdjustCoordinates(ByVal node As PtClass, ByVal pfDic As Dictionary(Of Integer, SolidFaceParaClass)) As PtClass
        Dim xyz17 As XYZ = node.xyz
        Dim pillarEdge As GraphicsClass = IdentifyNodeSetBoard(xyz17, listAimsPg) '辨别点在板上. 壁面,板底
        ' The point stays where it is when no support outline contains it.
        If pillarEdge Is Nothing Then Return node
        Dim tempH As Double = 0.0 ' 目标的实体高度
        ' Target height is one cover below the support bottom for downward bars, and one cover
        ' above the support top for upward bars.
        If IsPierTowardsUp = False Then
            tempH = pillarEdge.lowHeight - bhc
        Else
            tempH = pillarEdge.topHeight + bhc
        End If

        ' node.no must be a key of pfDic.
        Dim solidFacePara As SolidFaceParaClass = pfDic(node.no)  '获取所在面.
        ' The vertical gap divided by the face cosine gives the move along the face. Example:
        ' point at 2000, target 2375, cosine 1 gives 375 along the reversed face direction, in
        ' feet after conversion. The absolute value keeps the move along -YVector.
        Dim changeValue As Double = Math.Abs((tempH - xyz17.Z * 304.8) / solidFacePara.cosValue) '按照当前高度.计算向上的取值差. 包含内外边距.计算内侧边距+截面厚度
        Dim newPoint As XYZ = ThreeDCalcClass.GetExpendPt(xyz17, -solidFacePara.YVector, changeValue / 304.8) '获取所在点
        node.xyz = newPoint
        Return node
    End Function

    ''' <summary>
    ''' 计算矩形柱的剪布置 2018.4.25(最新版)
    ''' </summary>
    ''' <param name="gjxx"></param>
    ''' <param name="gjName"></param>
    ''' <param name="solidClass"></param>
    ''' <param name="mainCalc"></param>
    ''' <remarks></remarks>
    Private Sub ArrangeNewMeshRebarOfRectPier1(ByVal gjxx As String, ByVal gjName As String, ByVal solidClass As SolidParaClass, ByVal mainCalc As CapCalcParaClass, ByVal hoopZJ As Double, ByRef listZJ As List(Of Double))
        If String.IsNullOrWhiteSpace(gjxx) Then Exit Sub

        '点 在结构中,标高可以作为管理数据. 如果是梁柱交叉 梁遇到柱,则不写点的标高. 否则,只需要比较第一个或者最后一个标高是否与 梁板高度一致
        Dim sp As String = bhc '剩余空格
        Dim additionalBendFeet As Double = 0.0 '附加弯折
        Dim allGS As Integer = 0
        Dim reinInfo1 As ReinInfoAnalyClass = Nothing, reinInfo2 As ReinInfoAnalyClass = Nothing
        Dim jmg As RemainGjClass = Nothing
        ' The two infos share jmg, so the remainder data from the second parse is what the layout
        ' uses.
        If gjxx.Contains(";") Then    '如果有两类筋
            Dim gjxx1 As String = ""
            Dim gjxx2 As String = ""
            ReinInfoAnalyClass.SplitRebarInfo(gjxx, gjxx1, gjxx2)
            AnalyzeRebarInfo(bhc, gjxx1, mainCalc.len, sp, reinInfo1, additionalBendFeet, jmg, 2.0)
            AnalyzeRebarInfo(bhc, gjxx2, mainCalc.len, sp, reinInfo2, additionalBendFeet, jmg, 2.0)
        Else
            AnalyzeRebarInfo(bhc, gjxx, mainCalc.len, sp, reinInfo1, additionalBendFeet, jmg, 2.0)
            reinInfo2 = reinInfo1
        End If
        ' The bar count of the first info drives the whole row.
        allGS = reinInfo1.gs
        Dim maxZJ As Double = Math.Max(reinInfo1.zj, reinInfo2.zj)
        listZJ.Add(maxZJ)
        Dim adjustZJ As Double = GetAdjustZJ(listZJ)

        Dim pfDic As Dictionary(Of Integer, SolidFaceParaClass) = solidClass.pfDic
        Dim cutSolid As Solid = solidClass.cutSolid
        Dim topZ As Double = solidClass.mTopH
        Dim bottomZ As Double = solidClass.mBottomH
        Dim tempSolidH As Double = topZ - bottomZ - 2 * bhc
        Dim maxTopZ As Double = 0
        Dim minbottomZ As Double = 0
        Dim bl As Boolean = GetAimsTopAndBottomHeight(listAimsPg, IsPierTowardsUp, maxTopZ, minbottomZ)
        Dim tempBottomZ As Double = 0 '计算起步距的最下面的标高
        If Not IsPierTowardsUp Then
            tempBottomZ = topZ  '在当前最下面的标高
            If bl AndAlso maxTopZ < tempBottomZ Then '
                tempBottomZ = maxTopZ
            End If
            tempBottomZ = (tempBottomZ - bhc) / 304.8
        Else '向上找
            tempBottomZ = bottomZ
            If bl AndAlso minbottomZ > tempBottomZ Then
                tempBottomZ = minbottomZ
            End If
            tempBottomZ = (tempBottomZ + bhc) / 304.8
        End If
        Dim objPs() As PointDouble = mainCalc.objPs
        ' The base segment moves one start distance in along mAng, then is stretched 100 plus
        ' cover beyond both ends.
        Dim objTempPoint1 As PointDouble = ComponentMath.GetExtendPt(objPs(0), mainCalc.mAng, CDbl(sp))
        Dim objTempPoint2 As PointDouble = ComponentMath.GetExtendPt(objPs(1), mainCalc.mAng, CDbl(sp))
        Dim lineAngle As Double = ComponentMath.GetLineAngle(objTempPoint2, objTempPoint1)
        objTempPoint1 = ComponentMath.GetExtendPt(objTempPoint1, lineAngle + 180, 100 + bhc) '暂时
        objTempPoint2 = ComponentMath.GetExtendPt(objTempPoint2, lineAngle, 100 + bhc)
        Dim isAddHook As Boolean = False '是否添加弯钩
        Dim caclLen As Double = bhc
        Dim barStyle As RebarStyle = RebarStyle.Standard
        Dim rebarHook1 As RebarHookOrientation = RebarHookOrientation.Left
        Dim rebarHook2 As RebarHookOrientation = RebarHookOrientation.Left
        Dim ttgs As Integer = 0
        Dim total As Integer = allGS
        For index As Integer = 0 To allGS - 1
            ttgs += 1
            Dim reinInfo As ReinInfoAnalyClass = Nothing
            If ttgs Mod 2 = 1 Then '单数
                reinInfo = reinInfo1
            Else
                reinInfo = reinInfo2
            End If
            If isHook AndAlso reinInfo.lb.Equals(MustLB) Then isAddHook = True
            ' Offset of this bar from the layout helper; the first and last bars are then adjusted
            ' for the hoop.
            Dim lenMove As Double = RemainGjClass.CalcLayoutMoveLen(index, allGS, reinInfo.zj, additionalBendFeet, jmg)
            Dim extendLen As Double = GetAdjustSpaceSkinLen(hoopZJ, reinInfo.zj)
            Dim extendMAX As Double = GetAdjustExtendSkinLen(hoopZJ, reinInfo.zj, bhc)
            If ttgs = 1 Then
                lenMove += extendLen
            ElseIf total = ttgs Then
                lenMove -= extendLen
            End If

            Dim pt1 As PointDouble = ComponentMath.GetExtendPt(objTempPoint1, mainCalc.mAng, lenMove)
            Dim pt2 As PointDouble = ComponentMath.GetExtendPt(objTempPoint2, mainCalc.mAng, lenMove)
            Dim xyz1 As XYZ = New XYZ(pt1.X / 304.8, pt1.Y / 304.8, tempBottomZ) '计算起步距后的实体对绘面.
            Dim xyz2 As XYZ = New XYZ(pt2.X / 304.8, pt2.Y / 304.8, tempBottomZ)
            Dim vect1 As XYZ = xyz2 - xyz1
            ' Hits of the layout line with the cut solid are paired in order, as in the other mesh
            ' routine.
            Dim listPtsDict As Dictionary(Of Double, XYZ) = GraphicOperation.GetIntersectionOfCurveToSolid(Line.CreateBound(xyz1, xyz2), cutSolid)

            If listPtsDict Is Nothing OrElse listPtsDict.Count = 0 OrElse listPtsDict.Count Mod 2 = 1 Then Continue For
            '将获取到的对象排序.
            Dim listPts() As PtClass = SortBegAndEnd(xyz1, listPtsDict)
            For j As Integer = 0 To listPts.Length - 1 Step 2
                Dim pairVect As XYZ = listPts(j + 1).xyz - listPts(j).xyz
                Dim tPt1 As PtClass = listPts(j)
                Dim tPt2 As PtClass = listPts(j + 1)
                If Not IsPierTowardsUp AndAlso maxTopZ < topZ Then
                    tPt1 = Me.AdjustCoordinates(tPt1, pfDic) '修改坐标在实体表面上。
                    tPt2 = Me.AdjustCoordinates(tPt2, pfDic)
                ElseIf IsPierTowardsUp AndAlso minbottomZ > bottomZ Then
                    tPt1 = Me.AdjustCoordinates(tPt1, pfDic) '修改坐标在实体表面上。
                    tPt2 = Me.AdjustCoordinates(tPt2, pfDic)
                End If

                ' The end clearance here is the cover itself; spans under twice the cover plus 25
                ' are skipped.
                If ThreeDCalcClass.CalcDistance(tPt1.xyz, tPt2.xyz) < 2 * caclLen + 25 Then
                    Continue For
                End If
                xyz1 = ThreeDCalcClass.GetExpendPt(tPt1.xyz, vect1, caclLen / pfDic(tPt1.no).cosValue / 304.8)
                xyz2 = ThreeDCalcClass.GetExpendPt(tPt2.xyz, -vect1, caclLen / pfDic(tPt2.no).cosValue / 304.8)
                tPt1.xyz = xyz1
                tPt2.xyz = xyz2
                Dim nos() As Integer = {tPt1.no, tPt2.no}
                Dim bhc2 As Double = bhc + adjustZJ

                Dim xyzTempArr() As XYZ = Nothing
                Me.CalcCurvePt(xyz1, vect1, pfDic(tPt1.no), nos, tempSolidH, cutSolid, topZ / 304.8, bottomZ / 304.8, pfDic, bhc2, xyzTempArr)
                nos = {tPt2.no, tPt1.no}
                Dim zxyzArr() As XYZ = Nothing
                Me.CalcCurvePt(xyz2, -vect1, pfDic(tPt2.no), nos, tempSolidH, cutSolid, topZ / 304.8, bottomZ / 304.8, pfDic, bhc2, zxyzArr)

                Dim setDirection As Integer = 0
                Dim tXyzList As List(Of XYZ) = Me.SetXyzSequence(xyzTempArr, zxyzArr, j, reinInfo, False, setDirection)
                If tXyzList.Count < 2 Then Continue For
                Dim bbgLine1 As RvtNodeExpressClass = Nothing
                Dim bbgLine2 As RvtNodeExpressClass = Nothing
                If Not listAimsPg Is Nothing Then
                    SetPierNodeValue(reinInfo.zj, reinInfo.lb, isAddHook, tPt1, tPt2, pfDic, tXyzList, setDirection, bbgLine1, bbgLine2, Nothing)
                End If

                Dim mergeJs As String = ""
                Dim mergeGszj As String = ""
                SetRebarJsJ(tXyzList, mergeJs, mergeGszj, setDirection, reinInfo, bbgLine1, bbgLine2)
                CalcNewRebar(reinInfo.gjxx, gjName, gjName, reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, tXyzList, mergeJs, mergeGszj, reinInfo.barType, 1, "", additionalBendFeet, Nothing, isAddHook, "曲柱", "曲柱", barStyle, rebarHook1, rebarHook2, False, Nothing, True)
            Next
        Next

    End Sub

    ''' <summary>
    ''' 设置端部出现顺序集合
    ''' </summary>
    ''' <param name="begPsArr">开始点集</param>
    ''' <param name="endPsArr">结束点集</param>
    ''' <param name="index">第index个点</param>
    ''' <param name="reinInfo">钢筋工程信息实体类</param>
    ''' <param name="isCalcArc">是否计算弯矩</param>
    ''' <param name="fixedEdge">拼接节点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetXyzSequence(ByVal begPsArr() As XYZ, ByVal endPsArr() As XYZ, ByVal index As Integer, ByVal reinInfo As ReinInfoAnalyClass, ByVal isCalcArc As Boolean, ByRef fixedEdge As Integer) As List(Of XYZ)
        ' The pair index comes in steps of 2, so index Mod 4 = 2 swaps begin and end for every
        ' second span, alternating the side each bar starts from.
        Dim mBegPsArr() As XYZ = begPsArr
        Dim mEndPsArr() As XYZ = endPsArr
        If index Mod 4 = 2 Then
            mBegPsArr = endPsArr
            mEndPsArr = begPsArr
        End If

        Dim reList As New List(Of XYZ)
        ' fixedEdge ends as the index of the last begin point.
        fixedEdge = -1
        For Each pt1 As XYZ In mBegPsArr
            fixedEdge += 1
            reList.Add(pt1)
        Next
        ' End points are added from the deepest traced point back to the end's own point.
        For i As Integer = mEndPsArr.Length - 1 To 0 Step -1
            Dim pt2 As XYZ = mEndPsArr(i)
            Dim dist1 As Double = ThreeDCalcClass.CalcDistance(reList(reList.Count - 1), pt2)
            ' When isCalcArc is set, end points forming an angle under 10° (or an undefined angle)
            ' with the previous segment are dropped.
            If isCalcArc AndAlso i - 1 >= 0 Then
                Dim vect1 As XYZ = mEndPsArr(i) - reList(reList.Count - 1)
                Dim vect2 As XYZ = mEndPsArr(i) - mEndPsArr(i - 1)
                Dim itemAngle As Double = ThreeDCalcClass.Get3DTwoLineAngle(vect1, vect2)
                If itemAngle < 10 OrElse Double.IsNaN(itemAngle) Then Continue For
            End If

            ' The first end point taken is dropped if it is too close to the last begin point:
            ' under 4.5 diameters for bars under 10, 3.5 for bars under 15, otherwise 2.5.
            ' Example: diameter 12 drops it under 42.
            If i = mEndPsArr.Length - 1 Then

                If reinInfo.zj < 10 Then
                    If dist1 < 4.5 * reinInfo.zj Then Continue For
                ElseIf reinInfo.zj < 15 Then
                    If dist1 < 3.5 * reinInfo.zj Then Continue For
                Else
                    If dist1 < 2.5 * reinInfo.zj Then Continue For
                End If
            End If
            reList.Add(pt2)
        Next

        ' Swapped spans are reversed back to their original order, and fixedEdge is remapped.
        ' Example: 4 points with fixedEdge 1 give 4 − 1 − 2 = 1.
        If index Mod 4 = 2 Then
            reList.Reverse()
            fixedEdge = reList.Count - fixedEdge - 2
        End If
        Return reList
    End Function

    ''' <summary>
    ''' 计算所在面节点
    ''' </summary>
    ''' <param name="oriXyz">开始点</param>
    ''' <param name="spVert">所在面法向量</param>
    ''' <param name="pfClass">所在面类</param>
    ''' <param name="noArr">所在面或者面的下一面编号组</param>
    ''' <param name="len">长度</param>
    ''' <param name="targetSolid">实体</param>
    ''' <param name="top">所在实体最高标高</param>
    ''' <param name="low">所在实体最小标高</param>
    ''' <param name="pfDic">面词典集</param>
    ''' <param name="psArr">节点组</param>
    ''' <remarks></remarks>
    Private Sub CalcCurvePt(ByVal oriXyz As XYZ, ByVal spVert As XYZ, ByVal pfClass As SolidFaceParaClass, ByVal noArr() As Integer, ByVal len As Double, ByVal targetSolid As Solid,
                            ByVal top As Double, ByVal low As Double, ByVal pfDic As Dictionary(Of Integer, SolidFaceParaClass), ByVal calcExtendBHC As Double, ByRef psArr() As XYZ)
        ' The array is seeded with the start point only on the first, non-recursive call.
        If psArr Is Nothing Then
            ReDim psArr(0)
            psArr(0) = oriXyz
        End If
        ' A remaining height of 3 or less stops tracing.
        If len <= 3.0 Then Exit Sub
        ' The probe runs len along the face direction, divided by the face cosine, so it is long
        ' enough to reach the next face.
        Dim nextPoint As XYZ = ThreeDCalcClass.GetExpendPt(oriXyz, pfClass.YVector, len / pfClass.cosValue)
        Dim no As Integer = -1
        Dim newPoint As XYZ = Nothing
        If GraphicOperation.CalCurveToSolidXyz(Line.CreateBound(oriXyz, nextPoint), targetSolid, newPoint, no) Then
            ' Hitting the same face, or the face at the bar's other end, ends the trace.
            If pfClass.no = no OrElse noArr(0) = no Then Exit Sub
            Dim solidFacePara As SolidFaceParaClass = pfDic(no)
            ' cValue converts the clearance into a distance along the face. It is the sine of the
            ' angle between the two face directions, or the cosine when the hit face is horizontal
            ' and the current direction is not vertical; 0 becomes 1.
            Dim cValue As Double = Math.Abs(Math.Sin(pfClass.YVector.AngleTo(solidFacePara.YVector)))
            If pfClass.YVector.X <> 0 OrElse pfClass.YVector.Y <> 0 Then
                If solidFacePara.normal.X = 0 AndAlso solidFacePara.normal.Y = 0 Then
                    '如果选择的是根竖面,则应与所求面垂直
                    cValue = Math.Abs(Math.Cos(pfClass.YVector.AngleTo(solidFacePara.YVector))) '2017.12.5
                End If
            End If

            If cValue = 0 Then cValue = 1
            Dim tempBHC As Double = calcExtendBHC
            ' Moving vertically onto a sloped face scales the clearance by the sine of the angle
            ' between their normals.
            If pfClass.YVector.X = 0 AndAlso pfClass.YVector.Y = 0 Then
                If solidFacePara.normal.X <> 0 OrElse solidFacePara.normal.Y <> 0 Then
                    tempBHC = Math.Abs(Math.Sin(pfClass.normal.AngleTo(solidFacePara.normal))) * calcExtendBHC
                End If
            End If
            ' The hit point is backed off along the face by the clearance, converted to feet.
            newPoint = ThreeDCalcClass.GetExpendPt(newPoint, -pfClass.YVector, tempBHC / cValue / 304.8)
            '如果柱中的这段 与 所用面 不相交. 则去除肃面不考虑
            If newPoint.Z < low OrElse newPoint.Z > top Then Exit Sub
            ' The face at the bar's far end is accepted only when moving straight up.
            If noArr(1) = solidFacePara.no Then
                If ThreeDCalcClass.IsSameXYZ(pfClass.YVector, New XYZ(0.0, 0.0, 1.0)) = False Then Exit Sub
            End If

            ReDim Preserve psArr(psArr.Length)
            psArr(psArr.Length - 1) = newPoint
            Dim vect As XYZ = New XYZ(solidFacePara.YVector.X, solidFacePara.YVector.Y, 0.0)
            ' Tracing continues only while the new face's plan direction matches the layout
            ' direction and the new face is not horizontal.
            Dim angle2 As Double = ThreeDCalcClass.Get3DTwoLineAngle(spVert, vect)
            If angle2 <> 0 Then
                Exit Sub
            End If
            If solidFacePara.normal.X = 0 AndAlso solidFacePara.normal.Y = 0 Then
                Exit Sub
            End If
            CalcCurvePt(newPoint, spVert, solidFacePara, noArr, len, targetSolid, top, low, pfDic, calcExtendBHC, psArr)
        End If

    End Sub

    ''' <summary>
    ''' 计算添加上端部弯折。
    ''' </summary>
    ''' <param name="zj">钢筋直径</param>
    ''' <param name="lb">钢筋类别</param>
    ''' <param name="isAddHook">是否添加弯钩</param>
    ''' <param name="begPt">计算后的真实的开始点</param>
    ''' <param name="endPt">计算后的真实的结束点</param>
    ''' <param name="pfDic">柱的表面集</param>
    ''' <param name="listXyz">钢筋的点集</param>
    ''' <param name="fixEdgeIndex">要保持的固定边缘点，不能挪动的控制点</param>
    ''' <param name="begNode">起始节点（严格的连接方式）</param>
    ''' <param name="endNode">末尾节点（非严格的连接方式）</param>
    ''' <remarks></remarks>
    Private Sub SetPierNodeValue(ByVal zj As Double, ByVal lb As String, ByVal isAddHook As Boolean, ByVal begPt As PtClass,
                                 ByVal endPt As PtClass, ByVal pfDic As Dictionary(Of Integer, SolidFaceParaClass),
                                 ByRef listXyz As List(Of XYZ), ByRef fixEdgeIndex As Integer,
                                 ByRef begNode As RvtNodeExpressClass, ByRef endNode As RvtNodeExpressClass,
                                  Optional ByVal arcCalcCol As Collection = Nothing)
        ' Support under each end point, found by plan position; a missing support gives zero
        ' anchorage space at that end.
        Dim begBasis As GraphicsClass = IdentifyNodeSetBoard(begPt.xyz, listAimsPg) '辨别点在支座. 算出起始点的x,y 轴下个支座和当前支座的高度差.
        Dim endBasis As GraphicsClass = IdentifyNodeSetBoard(endPt.xyz, listAimsPg)
        Dim begZ As Double = begPt.xyz.Z * 304.8
        Dim endZ As Double = endPt.xyz.Z * 304.8

        '1.获取锚固部位
        Dim bbgBaseZj1 As Double = 0
        Dim bbgBaseZj1_2 As Double = 0

        If Not begBasis Is Nothing Then
            ' Support cover from its profile, adjusted by GetBaseBhc.
            bbgBaseZj1 = GetBaseBhc(begBasis, listOriSolid(0))

            '计算顶部距离支座的距离
            bbgBaseZj1_2 = Math.Round(begBasis.topHeight - begBasis.lowHeight)
            ' Space to the support's far face minus the cover: upward, end height minus support
            ' bottom; downward, support top minus end height.
            If IsPierTowardsUp Then
                bbgBaseZj1_2 = Math.Round(begZ - begBasis.lowHeight) - bhc
            Else
                bbgBaseZj1_2 = Math.Round(begBasis.topHeight - begZ) - bhc
            End If
        End If

        Dim bbgBaseZj2 As Double = 0
        Dim bbgBaseZj2_2 As Double = 0
        If Not endBasis Is Nothing Then
            bbgBaseZj2 = GetBaseBhc(endBasis, listOriSolid(0))

            bbgBaseZj2_2 = Math.Round(endBasis.topHeight - endBasis.lowHeight)
            If IsPierTowardsUp Then
                bbgBaseZj2_2 = Math.Round(endZ - endBasis.lowHeight) - bhc
            Else
                bbgBaseZj2_2 = Math.Round(endBasis.topHeight - endZ) - bhc
            End If
        End If

        Dim begEndVect As XYZ = endPt.xyz - begPt.xyz
        ' Z is removed so the bends are horizontal.
        begEndVect = New XYZ(begEndVect.X, begEndVect.Y, 0)  '将任意一组转为0，以免局部坐标偏移
        Dim begVectNormal As XYZ = Nothing
        Dim begCV As Double = 0
        Dim endVectNormal As XYZ = Nothing
        Dim endCV As Double = 0
        ' Face directions and cosines come from the face dictionary, or from the collection [begin
        ' vector, begin cosine, end vector, end cosine] passed by the circular mesh.
        If arcCalcCol Is Nothing Then
            Dim pfClass As SolidFaceParaClass = pfDic(begPt.no)
            Dim endPfClass As SolidFaceParaClass = pfDic(endPt.no)
            begVectNormal = -pfClass.YVector
            begCV = pfClass.cosValue
            endVectNormal = -endPfClass.YVector
            endCV = endPfClass.cosValue
        Else
            begVectNormal = -CType(arcCalcCol(1), XYZ)
            begCV = CDbl(arcCalcCol(2))
            endVectNormal = -CType(arcCalcCol(3), XYZ)
            endCV = CDbl(arcCalcCol(4))
        End If

        ' Anchorage length is (space − support cover) / cosine, at least 0. Example upward: end at
        ' 2600, support bottom 2000 and cover 25 give 575; a support cover of 30 leaves 545.
        Dim bbgLength1 As Double = Math.Round((bbgBaseZj1_2 - bbgBaseZj1) / begCV)
        Dim bbgLength2 As Double = Math.Round((bbgBaseZj2_2 - bbgBaseZj2) / endCV)
        If bbgLength1 < 0.0 Then bbgLength1 = 0.0
        If bbgLength2 < 0.0 Then bbgLength2 = 0.0
        ' End points are pulled in by cover/cos along the face, giving the anchorage start points.
        Dim tPt1 As XYZ = ThreeDCalcClass.GetExpendPt(begPt.xyz, begVectNormal, bhc / begCV / 304.8) '计算向内偏移的点。
        Dim tPt2 As XYZ = ThreeDCalcClass.GetExpendPt(endPt.xyz, endVectNormal, bhc / endCV / 304.8)

        '-写入数据中,并保证首位两个数据绝对不可以被改变偏移.
        If listXyz.Count = 2 Then
            listXyz = New List(Of XYZ)
            listXyz.Add(tPt1)
            listXyz.Add(begPt.xyz)
            listXyz.Add(endPt.xyz)
            listXyz.Add(tPt2)
            fixEdgeIndex = 1
        Else
            listXyz(0) = tPt1
            listXyz(listXyz.Count - 1) = tPt2
        End If

        ' The begin point bends away from the end and the end point bends away from the begin,
        ' both horizontally.
        begNode = Me.CalcNodeOfAnchorFoundation(tPt1, zj, lb, begVectNormal, -begEndVect, bbgLength1)
        endNode = Me.CalcNodeOfAnchorFoundation(tPt2, zj, lb, endVectNormal, begEndVect, bbgLength2)
        If endNode IsNot Nothing Then
        End If
    End Sub

    ''' <summary>
    ''' 设置矩形柱子端部节点的值及点
    ''' </summary>
    ''' <param name="zj"></param>
    ''' <param name="lb"></param>
    ''' <param name="lineVert">柱子向量，第一个需偏移的向量</param>
    ''' <param name="spVert">柱子横截面向量，第二个偏移的向量</param>
    ''' <param name="begXyz">原始锚固开始点，此点会偏移</param>
    ''' <param name="begNode">偏移后的锚固值</param>
    ''' <remarks></remarks>
    Private Sub SetNodeValueOfRectPier(ByVal zj As Double, ByVal lb As String, ByVal bhc As Double, ByVal lineVert As XYZ, ByVal spVert As XYZ, ByRef begXyz As XYZ, ByRef begNode As RvtNodeExpressClass)
        Dim mBegBasis As GraphicsClass = IdentifyNodeSetBoard(begXyz, listAimsPg)
        ' Without a containing support nothing changes.
        If mBegBasis Is Nothing Then Return
        Dim mBegZ As Double = begXyz.Z * 304.8
        Dim mBbgBaseZj1 As Double = GetBaseBhc(mBegBasis, listOriSolid(0))
        Dim mBbgBaseZj1_1 As Double = Math.Round(mBegBasis.topHeight - mBegBasis.lowHeight)   '整个梁的高度
        ' Space to the support's far face minus cover, as in SetPierNodeValue.
        If IsPierTowardsUp = True Then
            mBbgBaseZj1_1 = Math.Round(mBegZ - mBegBasis.lowHeight) - bhc
        Else
            mBbgBaseZj1_1 = Math.Round(mBegBasis.topHeight - mBegZ) - bhc
        End If
        Dim cosValue As Double = Math.Abs(Math.Cos(lineVert.AngleTo(XYZ.BasisZ)))
        ' The anchorage length also subtracts half the bar diameter, then divides by the bar's
        ' cosine to vertical. Example: space 575, support cover 30, diameter 20 and cosine 1 give
        ' 535.
        Dim bbgLength1 As Double = Math.Round((mBbgBaseZj1_1 - mBbgBaseZj1 - zj / 2) / cosValue)
        ' The start moves by cover/cos along lineVert; callers pass the reversed bar, so it moves
        ' away from the bar's far end.
        Dim tempBegXyz As XYZ = ThreeDCalcClass.GetExpendPt(begXyz, lineVert, bhc / cosValue / 304.8)
        begXyz = tempBegXyz
        begNode = Me.CalcNodeOfAnchorFoundation(tempBegXyz, zj, lb, lineVert, spVert, bbgLength1)
    End Sub

    ''' <summary>
    ''' 计算端部的节点的设置参数。
    ''' </summary>
    ''' <param name="oXyz"></param>
    ''' <param name="zj"></param>
    ''' <param name="lb"></param>
    ''' <param name="lineVert"></param>
    ''' <param name="srcd">节点对应的线段长度</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcNodeOfAnchorFoundation(ByVal oXyz As XYZ, ByVal zj As Double, ByVal lb As String, ByVal lineVert As XYZ, ByVal wzVert As XYZ, ByVal srcd As Double) As RvtNodeExpressClass
        ' Offsets are in feet (mm / 304.8); express and dimExp carry the formula text and its
        ' label.
        Dim mapData As New JssMapData("cz", zj, False)
        Dim offsetData As New RvtExOffsetData
        Dim express As String = ""
        Dim dimExp As String = ""
        Dim posiEles() As XYZ = Nothing
        If IsPierTowardsUp Then
            ' Upward bars follow the "柱顶部主筋锚固" setting; any other value leaves the node without
            ' offsets.
            Select Case CType(CElem, CElement).GetNodeSetValueByName("柱顶部主筋锚固")
                Case "直锚"
                    ' Straight anchorage takes its required length from "顶层柱锚入板部位长度". If the space
                    ' srcd suffices, the bar goes straight along lineVert; otherwise srcd goes
                    ' straight and the rest bends along wzVert. Example: 600 required with 450
                    ' space gives 450 + 150.
                    Dim bSAnchor As String = CType(CElem, CElement).GetNodeSetValueByName("顶层柱锚入板部位长度")
                    Dim clacS As JssResult = CalcFormulaValue(bSAnchor, mapData, zj, lb, tqd, kzdj, djjtmjbfl)
                    If clacS.Value > 0 Then
                        If clacS.Value <= srcd Then
                            offsetData.Add(clacS.Value / 304.8, lineVert)
                            express = clacS.Express
                            dimExp = "锚固部位"
                        Else  '如果不满足需求。
                            offsetData.Add(srcd / 304.8, lineVert)
                            Dim afterBend As Double = clacS.Value - srcd
                            offsetData.Add(afterBend / 304.8, wzVert)
                            express = clacS.Express
                            dimExp = "锚固部位"
                        End If
                    End If
                Case "锚入梁"
                    ' Anchorage into a beam requires max(ln/3, 500). If the space is short, srcd
                    ' goes straight, and a bend of the "柱顶部主筋下向弯折长度" length is added when that
                    ' length is positive.
                    Dim bbgPosiS As JssResult = CalcFormulaValue("max(ln/3,500)", mapData, zj, lb, tqd, kzdj, djjtmjbfl)
                    If srcd >= bbgPosiS.Value Then
                        offsetData.Add(bbgPosiS.Value / 304.8, lineVert)
                        express = bbgPosiS.Express
                        dimExp = "锚固部位"
                    Else '如果不满足需求。
                        offsetData.Add(srcd / 304.8, lineVert)
                        express = srcd.ToString
                        dimExp = "锚固部位"
                        Dim afterBendNode As String = GetNodeSetValueByName("柱顶部主筋下向弯折长度")
                        Dim bendLen As JssResult = CalcFormulaValue(afterBendNode, mapData)
                        If bendLen.Value > 0 Then
                            Dim bendValue As Double = bendLen.Value
                            offsetData.Add(bendValue / 304.8, wzVert)
                            express = express & "+" & bendLen.Express
                            dimExp = dimExp & "上向弯折"
                        End If
                    End If
            End Select
        Else
            ' Downward bars use the same into-beam rule, with the "柱底部主筋上向弯折长度" bend.
            Dim bbgPosiS As JssResult = CalcFormulaValue("max(ln/3,500)", mapData, zj, lb, tqd, kzdj, djjtmjbfl)
            If srcd >= bbgPosiS.Value Then
                offsetData.Add(bbgPosiS.Value / 304.8, lineVert)
                express = bbgPosiS.Express
                dimExp = "锚固部位"
            Else '如果不满足需求。
                offsetData.Add(srcd / 304.8, lineVert)
                express = srcd.ToString
                dimExp = "锚固部位"
                Dim afterBendNode As String = GetNodeSetValueByName("柱底部主筋上向弯折长度")
                Dim bendLen As JssResult = CalcFormulaValue(afterBendNode, mapData)
                If bendLen.Value > 0 Then
                    Dim bendValue As Double = bendLen.Value
                    offsetData.Add(bendValue / 304.8, wzVert)
                    express = express & "+" & bendLen.Express
                    dimExp = dimExp & "上向弯折"
                End If
            End If
        End If
        Dim reBBG As RvtNodeExpressClass = RvtNodeExpressClass.Create(offsetData, express, dimExp)
        Return reBBG
    End Function

    ''' <summary>
    ''' 计算端部底部的节点设置。
    ''' </summary>
    ''' <param name="oXyz"></param>
    ''' <param name="zj"></param>
    ''' <param name="wzVert"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcTopWzNode(ByVal oXyz As XYZ, ByVal zj As Double, ByVal wzVert As XYZ) As RvtNodeExpressClass
        ' Returns Nothing unless the "柱顶部主筋下向弯折长度" formula is positive; 200 gives one offset of
        ' 200/304.8 feet along wzVert.
        Dim mapData As New JssMapData("cz", zj, False)
        Dim afterBendNode As String = CType(CElem, CElement).GetNodeSetValueByName("柱顶部主筋下向弯折长度")
        Dim bendLen As JssResult = CalcFormulaValue(afterBendNode, mapData)
        Dim wzNode As RvtNodeExpressClass = Nothing
        If bendLen.Value > 0 Then
            Dim bendValue As Double = bendLen.Value
            Dim offsetData As New RvtExOffsetData
            offsetData.Add(bendValue / 304.8, wzVert)
            wzNode = RvtNodeExpressClass.Create(offsetData, bendLen.Express, "下向弯折")
        End If
        Return wzNode
    End Function

    ''' <summary>
    ''' 计算圆柱的端箍筋
    ''' </summary>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <param name="gjys">钢筋样式（单螺旋，双螺旋）</param>
    ''' <param name="hoopZJ">锚固的箍筋直径</param>
    ''' <remarks></remarks>
    Private Sub CalcHookRebarOfCirclePier(ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal gjys As String, ByRef hoopZJ As Double)
        Dim gjxx As String = GetValueByName("柱顶部主筋信息")
        ' The same info serves both ring hoops and the spiral; empty info places nothing and
        ' leaves hoopZJ unchanged.
        If String.IsNullOrWhiteSpace(gjxx) Then Exit Sub
        Dim boardEdge As GraphicsBlock = Nothing
        Dim len As Double = Math.Abs(solidClass.mTopH - solidClass.mBottomH) '两个实体的高度差
        ' Single spiral: ring hoops on the original end face the bars anchor into (bottom for
        ' downward, top for upward), merged to union form.
        If gjys.Equals(SingleSpiral) Then
            If Not IsPierTowardsUp Then
                boardEdge = oriSolidClass.mLowObj
            Else
                boardEdge = oriSolidClass.mTopObj
            End If
            LayerObjectClass.UionObjToUnion(boardEdge, boardEdge)
            ArrangeHookRebarOfCirclePier(solidClass, oriSolidClass, gjxx, boardEdge, len, hoopZJ)
        ElseIf gjys.Equals(DoubleSpiral) Then
            '双循环箍筋不做弯锚
            If SameGraphyClass.GetJMType(solidClass.mTopObj) <> "圆形" Then Exit Sub
            ' Double spiral needs a circular cut top and a top area not larger than the bottom by
            ' more than 0.1.
            If solidClass.mTopObj.CalcArea - solidClass.mLowObj.CalcArea > 0.1 Then Exit Sub
            ArrangeSpiralRebarOfCirclePier(gjxx, solidClass, oriSolidClass, len, hoopZJ)

        End If
    End Sub

    ''' <summary>
    ''' 计算圆形柱子的抗震直锚
    ''' </summary>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <param name="hoopZJ">锚固的箍筋直径</param>
    ''' <remarks></remarks>
    Private Sub ArrangeHookRebarOfCirclePier(ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal gjxx As String, ByVal obj As GraphicsBlock, ByVal len As Double, ByRef hoopZJ As Double)
        ' Same layering as the rectangular version; the slicing plane comes from the bounding
        ' rectangle of obj, and no ties are added.
        Dim qbjl As String = GetCalcSetValueByName("起步距方式")
        Dim additionalBendFeet As Double = 0.0 '附加弯折
        Dim reinInfo As ReinInfoAnalyClass = Nothing '钢筋相关参数
        Dim remainGJ As RemainGjClass = Nothing   '剩余钢筋
        If Not AnalyzeRebarInfo(bhc, gjxx, len, qbjl, reinInfo, additionalBendFeet, remainGJ, 2.0) Then Exit Sub
        Dim zj As Double = reinInfo.zj
        Dim JM As Double = reinInfo.JM
        Dim lb As String = reinInfo.lb
        Dim gs As Integer = reinInfo.gs
        hoopZJ = zj
        Dim orgZ As Double = solidClass.mBottomH + CDbl(qbjl)
        ' Bounding-rectangle corners of the end face define each slicing plane.
        Dim objsTemp() As PointDouble = GraphicOperation.GetMbrToPs(obj.DblMbr)
        Dim cutSolid As Solid = solidClass.cutSolid
        Dim brTag As String = "端部"
        Dim bzclTag As String = "弯折"
        Dim barStyle As RebarStyle = RebarStyle.Standard
        Dim rebarHook1 As RebarHookOrientation = RebarHookOrientation.Left
        Dim rebarHook2 As RebarHookOrientation = RebarHookOrientation.Left
        For index As Integer = 0 To gs - 1
            Dim extendLenMove As Double = RemainGjClass.CalcLayoutMoveLen(index, gs, reinInfo.zj, additionalBendFeet, remainGJ)
            Dim tempZ As Double = orgZ + extendLenMove
            Dim rPts As List(Of XYZ) = Nothing
            GraphicOperation.PointArrayToListXyz(objsTemp, tempZ, rPts)
            Dim tPlane As Plane = GraphicOperation.CreatePlaneByXyz(rPts)
            Dim rCurve As List(Of Curve) = Nothing
            Dim resultObj As GraphicsBlock = Nothing
            If Not GetCutHoopCurves(cutSolid, tPlane, tempZ, zj, rCurve, resultObj) Then  '获取与端部面相交的截面线
                Continue For
            End If
            If rCurve Is Nothing Then Continue For
            '计算横向锚固.
            Dim br As String = ""
            Dim brLb As String = "箍筋"
            For index1 As Integer = 0 To rCurve.Count - 1
                Dim lastCurve As Curve = If(index1 > 0, rCurve(index1 - 1), Nothing)
                Dim tempCurve As Curve = rCurve(index1)
                Dim nextCurve As Curve = If(index1 < rCurve.Count - 1, rCurve(index1 + 1), Nothing)
                Dim resize As Double = GetRVTResize(reinInfo.lb, reinInfo.zj, tempCurve, lastCurve, nextCurve)
                Dim tempLen As Double = Math.Round((tempCurve.Length * 304.8 + resize))
                br &= tempLen & "+"
            Next
            br = br.TrimEnd("+"c)
            Dim jmType As String = SameGraphyClass.GetJMType(resultObj)
            If GraphicOperation.IsSameCenterOfCircle(resultObj) Then
                Dim radius As Double = Math.Round(ComponentMath.GetRadiusByMbr(resultObj.DblMbr))
                Dim dPara As String = CType(CElem, CElement).GetCalcSetValueByName("箍筋半径")
                Dim zsChDistance As String = ""
                Dim rslt As JssResult = CalcFormulaValue(dPara, New JssMapData(False), zj, lb, tqd, kzdj, djjtmjbfl)
                br = "D" & radius & "*Π+" & bhc & "-" & rslt.Express
                brLb = "多边形"
                CircleCurvesAddAnchorLen(rslt, rCurve)
            ElseIf jmType = "矩形" Then
                Dim long1 As Double = Math.Round(DirectCast(resultObj, UnionBlock).data(1).CalcLen)
                Dim wide1 As Double = Math.Round(DirectCast(resultObj, UnionBlock).data(2).CalcLen)
                If wide1 > long1 Then
                    Dim tempD As Double = wide1
                    wide1 = long1
                    long1 = tempD
                End If

                br = "b/2+" & long1 & "-" & bhc & "+" & wide1 & "-" & bhc & "*2"
                brLb = "箍筋"
            End If
            CalcNewRebar(gjxx, bzclTag, bzclTag, zj, lb, ClassName, ClassName, reinInfo.djType, Nothing, br, brLb, reinInfo.barType, 1, "", additionalBendFeet, XYZ.BasisZ, True, brTag, brTag, barStyle, rebarHook1, rebarHook2, False, rCurve, False)
        Next

    End Sub

    ''' <summary>
    ''' 计算圆形柱子的螺旋直锚
    ''' </summary>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <param name="len"></param>
    ''' <param name="hoopZJ">螺旋的箍筋直径</param>
    ''' <remarks></remarks>
    Private Sub ArrangeSpiralRebarOfCirclePier(ByVal gjxx As String, ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal len As Double, ByRef hoopZJ As Double)
        '用于布置螺旋筋
        Dim qbjl As String = GetCalcSetValueByName("螺旋筋起步距公式") '用于记录起步距
        Dim additionalBendFeet As Double = 0.0 '附加弯折
        Dim reinInfo As ReinInfoAnalyClass = Nothing '钢筋相关参数
        Dim remainGJ As RemainGjClass = Nothing   '剩余钢筋
        ' The start-distance formula from "螺旋筋起步距公式" is evaluated here; a column too short for it
        ' places nothing.
        If Not AnalyzeRebarInfo(bhc, gjxx, len, qbjl, reinInfo, additionalBendFeet, remainGJ, 2.0) Then Exit Sub
        Dim zj As Double = reinInfo.zj
        Dim JM As Double = reinInfo.JM
        Dim lb As String = reinInfo.lb
        Dim gs As Integer = reinInfo.gs
        hoopZJ = zj
        Dim rebarShape As RebarShape = Nothing
        Dim isRebarShape As Boolean = False
        ' A spiral shape is built only when the shape table holds SpiralMark; otherwise an empty
        ' shape list is still recorded with the statement text.
        If ParamMgr.RvtRebarParam.BarShapes.ContainsKey(SpiralMark) Then
            rebarShape = ParamMgr.RvtRebarParam.BarShapes(SpiralMark)
            isRebarShape = True
        End If
        Dim curObj As GraphicsBlock = oriSolidClass.mTopObj
        ' The spiral origin is the bounding rectangle's minimum corner moved in by cover less half
        ' the diameter, and the radius shrinks by the same amount. Example: radius 300, cover 25
        ' and diameter 10 give 280.
        Dim btPt As PointDouble = New PointDouble(curObj.DblMbr.XMin + bhc - zj / 2, curObj.DblMbr.YMin + bhc - zj / 2)
        Dim radius As Double = ComponentMath.GetRadiusByMbr(curObj.DblMbr) - bhc + zj / 2
        If ComponentMath.IsPtDblNothing(btPt) Then Exit Sub
        Dim lenFintal As Double = len - bhc - CDbl(qbjl)
        Dim extendLen As JssResult = GetHookRebarLen("螺旋筋", zj, lb, kzdj, "底层")
        lenFintal = len
        ' Rounded diameter of the top outline, used in the length statement.
        Dim cirlen As Double = Math.Round(ComponentMath.GetRadiusByMbr(curObj.DblMbr) * 2)
        Dim dxyBBJ As String = "(D/Π-2*c1-2*c2)" '用于导出表格
        ' The statement text records the spiral length as a formula of diameter, cover, pitch JM
        ' and height, plus two end extensions.
        Dim StatementDetail As String = "(" & cirlen & "-" & bhc & "+" & zj & ")*Π+(" & cirlen & "-" & bhc & "*2+" & zj & ")*Π/" & JM & "*(" & lenFintal & "-" & bhc & ")/" & JM & "+" & extendLen.Express & "*2"

        Dim rebarShapes() As CxShapeRebar = {}
        If isRebarShape Then
            ' Parameters are in feet; the layer height is the length less the cover and the start
            ' distance.
            Dim hlBaseOrigin As New CxXYZ(btPt.X, btPt.Y, solidClass.mBottomH + CDbl(qbjl))
            Dim xVec As New CxXYZ(2 * radius, 0, 0)
            Dim yVec As New CxXYZ(0, 2 * radius, 0)
            Dim hlBaseAddArgs As New CxParaStorage  '添加钢筋的参数.
            hlBaseAddArgs.AddParameter("m_rebartype", -1017042, JM / 304.8)  '模型的数据单位是尺.
            hlBaseAddArgs.AddParameter("m_lineCount", -1017045, 1)
            hlBaseAddArgs.AddParameter("m_layerCount", -1017044, 2)
            hlBaseAddArgs.AddParameter("m_layerHeight", -1017043, (len - bhc - CDbl(qbjl)) / 304.8)
            hlBaseAddArgs.AddParameter("radius", 313060, radius / 304.8)
            Dim hlBaseAddDatas As New CxRebarDataClass(CxRebarStyle.Spiral, SpiralMark, hlBaseOrigin, xVec, yVec, hlBaseAddArgs, 621, True, "端部", "端部")
            Dim hlBaseRebar As New CxShapeRebar
            hlBaseRebar.InitData(CxRebarStyle.Spiral, CType(CBase, RebarEngine.Calculate.CalParentBase).Id, DoubleSpiral, DoubleSpiral, hlBaseAddDatas.ShapeName, hlBaseAddDatas.origin, hlBaseAddDatas.xVec, hlBaseAddDatas.yVec, hlBaseAddDatas.ParaStorage)
            hlBaseRebar.SetRebarHookResult(extendLen, extendLen)
            rebarShapes = {hlBaseRebar}
        End If

        ' The result goes straight to the calculation result manager rather than through
        ' CalcNewRebar.
        Dim mStorage As New CxStorageData(rebarShapes)
        mStorage.SetCxSteelModule(CBase, ClassName, CType(CBase, RebarEngine.Calculate.CalParentBase).Id, CType(CBase, RebarEngine.Calculate.CalParentBase).Name, DoubleSpiral, gjxx, zj, lb, 621, StatementDetail, dxyBBJ, 1, "", 0, "螺旋箍", ClassName, reinInfo.djType, 0, 0)
        RebarEngine.PubModule.CalDoc.CalResultMgr.AddResultModule(mStorage)
    End Sub

    ''' <summary>
    ''' 计算圆柱的网片筋
    ''' </summary>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="oriSolidClass">立柱原始实体相关数据类(未计算起步距的实体对象集)</param>
    ''' <param name="hoopZJ">锚固的箍筋的直径</param>
    ''' <remarks></remarks>
    Private Sub CalcNewMeshRebarOfCirclePier(ByVal solidClass As SolidParaClass, ByVal oriSolidClass As SolidParaClass, ByVal hoopZJ As Double)
        '网片筋相关参数.
        Dim xyPara As CapCalcParaClass = Nothing
        Dim yPara As CapCalcParaClass = Nothing
        ' Section of the cut solid one cover below its top, inside the original top's bounding
        ' rectangle; if there is no section, nothing is placed.
        Dim boardEdge As GraphicsBlock = GraphicOperation.GetObjWithConstructPlane(solidClass.cutSolid, GraphicOperation.GetMbrToPs(oriSolidClass.mTopObj.DblMbr), solidClass.mTopH - bhc)
        If boardEdge Is Nothing Then Exit Sub
        ' Bounding-rectangle corners and edge lengths of that section.
        Dim lPts() As PointDouble = GraphicOperation.GetMbrToPs(boardEdge.DblMbr)
        Dim length1 As Double = Math.Round(ComponentMath.CalcDistance(lPts(0), lPts(1)))
        Dim length2 As Double = Math.Round(ComponentMath.CalcDistance(lPts(1), lPts(2)))
        Dim xGJXX As String = GetValueByName("柱顶部中心筋1编号")
        Dim yGJXX As String = GetValueByName("柱顶部中心筋2编号")

        ' Differing end areas use the cut bottom's rectangle as the far outline; equal ones use
        ' the section for both.
        If Not Math.Abs(solidClass.mTopObj.CalcArea - solidClass.mLowObj.CalcArea) < 1.0 Then
            If solidClass.mLowObj Is Nothing Then Exit Sub
            Dim boardEdge2 As GraphicsBlock = solidClass.mLowObj
            Dim lPts2() As PointDouble = GraphicOperation.GetMbrToPs(boardEdge2.DblMbr)
            Dim length3 As Double = Math.Round(ComponentMath.CalcDistance(lPts2(0), lPts2(1)))
            Dim length4 As Double = Math.Round(ComponentMath.CalcDistance(lPts2(1), lPts2(2)))
            SetCalcParaOfXY1(length2, length1, lPts, lPts2, xyPara, yPara)
            CalcMeshRebarWithLowGraphy(xGJXX, "x轴钢筋", solidClass, xyPara, hoopZJ, 1)
            CalcMeshRebarWithLowGraphy(yGJXX, "y轴钢筋", solidClass, yPara, hoopZJ, 1)
        Else
            SetCalcParaOfXY1(length2, length1, lPts, lPts, xyPara, yPara)
            CalcMeshRebarWithLowGraphy(xGJXX, "x轴钢筋", solidClass, xyPara, hoopZJ, 0)
            CalcMeshRebarWithLowGraphy(yGJXX, "y轴钢筋", solidClass, yPara, hoopZJ, 0)
        End If
    End Sub

    ''' <summary>
    ''' 计算 网片.(可基本主筋选在1.5个直径的距离,自动添加或者去除跟数,主筋的跟数偏小时。则按照映射比例提取中间的一部分)
    ''' </summary>
    ''' <param name="gjxx">钢筋信息</param>
    ''' <param name="gjName">钢筋名称</param>
    ''' <param name="solidClass">实体</param>
    ''' <param name="mainCalc">计算主筋的参数类</param>
    ''' <param name="hoopZJ">箍筋直径</param>
    ''' <remarks></remarks>
    Private Sub CalcMeshRebarWithLowGraphy(ByVal gjxx As String, ByVal gjName As String, ByVal solidClass As SolidParaClass, ByVal mainCalc As CapCalcParaClass, ByVal hoopZJ As Double, Optional ByVal style As Integer = 0)
        ' Parses one or two infos over the first length, moves the base segment in by the start
        ' distance plus disLen, and stretches it 100 plus cover each way before placing the mesh.
        If String.IsNullOrWhiteSpace(gjxx) Then Exit Sub
        Dim sp As String = bhc
        Dim space As Double = 0
        Dim allGS As Integer = 0
        Dim reinInfo1 As ReinInfoAnalyClass = Nothing, reinInfo2 As ReinInfoAnalyClass = Nothing
        Dim mRemainGJ As RebarEngine.RemainGjClass = Nothing

        If gjxx.Contains(";") Then   '如果有两类筋
            Dim gjxx1 As String = ""
            Dim gjxx2 As String = ""
            ReinInfoAnalyClass.SplitRebarInfo(gjxx, gjxx1, gjxx2)
            ' space receives the bar spacing and mRemainGJ the remainder data; the second parse
            ' overwrites both.
            AnalyzeRebarInfo(bhc, gjxx1, mainCalc.len1, sp, reinInfo1, space, mRemainGJ, 2.0)
            AnalyzeRebarInfo(bhc, gjxx2, mainCalc.len1, sp, reinInfo2, space, mRemainGJ, 2.0)

        Else
            AnalyzeRebarInfo(bhc, gjxx, mainCalc.len1, sp, reinInfo1, space, mRemainGJ, 2.0)
            reinInfo2 = reinInfo1
        End If
        allGS = reinInfo1.gs
        Dim pfDic As Dictionary(Of Integer, SolidFaceParaClass) = solidClass.pfDic
        Dim topZ As Double = solidClass.mTopH
        Dim bottomZ As Double = solidClass.mBottomH

        Dim objPs() As PointDouble = mainCalc.objPs
        Dim objTempPoint1 As PointDouble = ComponentMath.GetExtendPt(objPs(0), mainCalc.mAng, CDbl(sp) + mainCalc.disLen)
        Dim objTempPoint2 As PointDouble = ComponentMath.GetExtendPt(objPs(1), mainCalc.mAng, CDbl(sp) + mainCalc.disLen)

        Dim lineAngle As Double = ComponentMath.GetLineAngle(objTempPoint2, objTempPoint1)
        objTempPoint1 = ComponentMath.GetExtendPt(objTempPoint1, lineAngle + 180, 100 + bhc) '暂时
        objTempPoint2 = ComponentMath.GetExtendPt(objTempPoint2, lineAngle, 100 + bhc)
        ArrangeMeshRebarOfCircle(solidClass, {objTempPoint1, objTempPoint2}, mainCalc.mAng, reinInfo1, reinInfo2, gjName,
                                 allGS, space, mRemainGJ, hoopZJ)
    End Sub

    ''' <summary>
    '''  布置圆形的网片筋
    ''' </summary>
    ''' <param name="solidClass"></param>
    ''' <param name="objPs"></param>
    ''' <param name="mAng"></param>
    ''' <param name="reinInfo1"></param>
    ''' <param name="reinInfo2"></param>
    ''' <param name="gjName"></param>
    ''' <param name="gs"></param>
    ''' <param name="space"></param>
    ''' <param name="remainGJ"></param>
    ''' <param name="hoopZJ"></param>
    ''' <remarks></remarks>
    Private Sub ArrangeMeshRebarOfCircle(ByVal solidClass As SolidParaClass, ByVal objPs() As PointDouble, ByVal mAng As Double,
                                         ByVal reinInfo1 As ReinInfoAnalyClass, ByVal reinInfo2 As ReinInfoAnalyClass,
                                            ByVal gjName As String, ByVal gs As Integer, ByVal space As Double, ByVal remainGJ As RemainGjClass, ByVal hoopZJ As Double)
        Dim pfDic As Dictionary(Of Integer, SolidFaceParaClass) = solidClass.pfDic
        ' Centre of the original bottom, used to detect the bar that would pass through the axis.
        Dim oriLowOringnal As PointDouble = ComponentMath.GetOriginPtByMbr(solidClass.oriLowObj.DblMbr)

        Dim lineAngle As Double = ComponentMath.GetLineAngle(objPs(1), objPs(0))
        Dim tempBH As Double = solidClass.mTopH
        Dim tempLow As Double = solidClass.mBottomH
        Dim topH As Double = tempBH - bhc
        Dim lowH As Double = tempLow + bhc
        Dim tempSolidH As Double = tempBH - tempLow - 2 * bhc
        Dim naz As Double = bhc
        Dim naz2 As Double = tempBH
        Dim aimsBasisTopHeight As Double = 0.0
        Dim aimsBasisLowHeight As Double = 0.0
        '对顶层柱的处理，顶部应在梁下，不在一更改前的筋头显示在原来的筋位置
        Dim hasAims As Boolean = GetAimsTopAndBottomHeight(listAimsPg, IsPierTowardsUp, aimsBasisTopHeight, aimsBasisLowHeight)
        ' The working height is the lower of the cut top and that support height, less cover.
        ' Example: top 3000, support 2500 and cover 25 give 2475 mm.
        If hasAims AndAlso aimsBasisTopHeight < naz2 Then naz2 = aimsBasisTopHeight
        Dim zhamgH As Double = (naz2 - bhc) / 304.8
        Dim isAddHook As Boolean = False '是否添加弯钩
        Dim barStyle As RebarStyle = RebarStyle.Standard
        Dim rebarHook1 As RebarHookOrientation = RebarHookOrientation.Left
        Dim rebarHook2 As RebarHookOrientation = RebarHookOrientation.Left
        Dim zz1 As Integer = 0
        Dim total As Integer = gs
        For index As Integer = 0 To gs - 1
            zz1 += 1
            Dim reinInfo As ReinInfoAnalyClass = Nothing
            ' Even indexes take the first info and odd ones the second.
            If index Mod 2 = 0 Then
                reinInfo = reinInfo1
            Else
                reinInfo = reinInfo2
            End If
            If isHook AndAlso reinInfo.lb.Equals(MustLB) Then isAddHook = True
            Dim extendLen As Double = RemainGjClass.CalcLayoutMoveLen(index, gs, reinInfo.zj, space, remainGJ)
            Dim extendLen2 As Double = GetAdjustSpaceSkinLen(hoopZJ, reinInfo.zj)
            Dim extendMax As Double = GetAdjustExtendSkinLen(hoopZJ, reinInfo.zj, bhc)
            If zz1 = 1 Then
                extendLen += extendLen2
            ElseIf total = zz1 Then
                extendLen -= extendLen2
            End If
            Dim point01 As PointDouble = ComponentMath.GetExtendPt(objPs(0), mAng, extendLen)
            Dim point02 As PointDouble = ComponentMath.GetExtendPt(objPs(1), mAng, extendLen)
            ' The middle bar, if it runs exactly through the centre, is nudged 2 along mAng.
            If index = CInt(Math.Floor(gs / 2.0)) AndAlso ComponentMath.IsOnLine(oriLowOringnal, point01, point02) Then
                point01 = ComponentMath.GetExtendPt(point01, mAng, 2) '加2误差或者减2误差
                point02 = ComponentMath.GetExtendPt(point02, mAng, 2)
            End If

            Dim beginVert As XYZ = Nothing
            Dim endVert As XYZ = Nothing
            ' Face directions at both ends come from the solid between the cover-inset top and
            ' bottom. If that fails, a band one cover deep under the top is tried; if both fail,
            ' the bar is skipped.
            If Not GetArcFaceBegAndEndVector({point01, point02}, solidClass.solid, lineAngle, topH, lowH, beginVert, endVert) Then
                If Not GetArcFaceBegAndEndVector({point01, point02}, solidClass.solid, lineAngle, topH, topH - bhc, beginVert, endVert) Then
                    Continue For
                End If
            End If

            ' The cosines of those directions to vertical scale the cover into distances along the
            ' face.
            Dim beginCosValue As Double = Math.Abs(Math.Cos(beginVert.AngleTo(New XYZ(0, 0, 1))))
            Dim endCosValue As Double = Math.Abs(Math.Cos(endVert.AngleTo(New XYZ(0, 0, 1))))

            Dim xyz1 As XYZ = New XYZ(point01.X / 304.8, point01.Y / 304.8, zhamgH)
            Dim xyz2 As XYZ = New XYZ(point02.X / 304.8, point02.Y / 304.8, zhamgH)
            Dim vect1 As XYZ = xyz2 - xyz1
            Dim listPtsDict As Dictionary(Of Double, XYZ) = GraphicOperation.GetIntersectionOfCurveToSolid(
                Line.CreateBound(xyz1, xyz2), solidClass.cutSolid)
            If listPtsDict Is Nothing OrElse listPtsDict.Count = 0 OrElse listPtsDict.Count Mod 2 = 1 Then Continue For

            '将获取到的对象排序.
            Dim listPts() As PtClass = SortBegAndEnd(xyz1, listPtsDict)
            For ii As Integer = 0 To listPts.Length - 1 Step 2
                Dim pairVect As XYZ = listPts(ii + 1).xyz - listPts(ii).xyz
                Dim tPt1 As PtClass = listPts(ii)
                Dim tPt2 As PtClass = listPts(ii + 1)
                ' aimsBasisTopHeight is 0 without supports, so this test passes whenever the cut
                ' top is above 0. AdjustCoordinates still returns the point unchanged when no
                ' support contains it.
                If aimsBasisTopHeight < tempBH Then
                    tPt1 = Me.AdjustCoordinates(tPt1, beginVert, beginCosValue)
                    tPt2 = Me.AdjustCoordinates(tPt2, endVert, endCosValue)
                End If

                If ThreeDCalcClass.CalcDistance(tPt1.xyz, tPt2.xyz) < 2 * naz + 25 Then
                    Continue For
                End If

                Dim cosValue As Double = beginCosValue
                Dim xyzVert As XYZ = beginVert
                ' Planar faces found in pfDic override the arc-derived direction and cosine.
                Me.GetCosValueAndVert(tPt1.no, pfDic, cosValue, xyzVert)
                xyz1 = ThreeDCalcClass.GetExpendPt(tPt1.xyz, vect1, naz / cosValue / 304.8)
                tPt1.xyz = xyz1
                Dim tempBegArr() As XYZ = Nothing
                Me.CalcCurvePt(xyz1, vect1, xyzVert, tempSolidH, beginVert, solidClass.cutSolid, tempBH / 304.8, tempLow / 304.8, pfDic, tempBegArr)
                ' Collection order is begin vector, begin cosine, end vector, end cosine, as
                ' SetPierNodeValue reads it.
                Dim setColBegPf As Collection = New Collection
                setColBegPf.Add(xyzVert)
                setColBegPf.Add(cosValue)

                cosValue = endCosValue
                xyzVert = endVert
                Me.GetCosValueAndVert(tPt2.no, pfDic, cosValue, xyzVert)
                xyz2 = ThreeDCalcClass.GetExpendPt(tPt2.xyz, -vect1, naz / cosValue / 304.8)
                tPt2.xyz = xyz2
                Dim tempEndArr() As XYZ = Nothing
                Me.CalcCurvePt(xyz2, -vect1, xyzVert, tempSolidH, endVert, solidClass.cutSolid, tempBH / 304.8, tempLow / 304.8, pfDic, tempEndArr)
                setColBegPf.Add(xyzVert)
                setColBegPf.Add(cosValue)

                Dim setDirection As Integer = 0
                ' isCalcArc True makes SetXyzSequence drop nearly straight points on the end side.
                Dim itXyzLlst As List(Of XYZ) = Me.SetXyzSequence(tempBegArr, tempEndArr, ii, reinInfo, True, setDirection)
                If itXyzLlst.Count < 2 Then Continue For
                Dim bbgLine1 As RvtNodeExpressClass = Nothing
                Dim bbgLine2 As RvtNodeExpressClass = Nothing
                If Not listAimsPg Is Nothing Then
                    Me.SetPierNodeValue(reinInfo.zj, reinInfo.lb, isAddHook, tPt1, tPt2, pfDic, itXyzLlst, setDirection, bbgLine1, bbgLine2, setColBegPf)
                End If
                Dim mergeJs As String = ""
                Dim mergeGszj As String = ""
                Me.SetRebarJsJ(itXyzLlst, mergeJs, mergeGszj, setDirection, reinInfo, bbgLine1, bbgLine2)
                Dim tBrTag As String = "曲柱"
                Me.CalcNewRebar(reinInfo.gjxx, gjName, gjName, reinInfo.zj, reinInfo.lb, ClassName, ClassName, reinInfo.djType, itXyzLlst, mergeJs, mergeGszj, reinInfo.barType, 1, "", space,
                                   Nothing, isAddHook, tBrTag, tBrTag, barStyle, rebarHook1, rebarHook2, False, Nothing, True)
            Next
        Next
    End Sub

    ''' <summary>
    '''  获取面的开头向量，末尾向量
    ''' </summary>
    ''' <param name="pts">起边缘线要重合的线</param>
    ''' <param name="targetSolid"></param> 
    ''' <param name="topZ">高处的面高度</param>
    ''' <param name="lowZ">低处的面高度</param>
    ''' <param name="begVert">起弯点的向量，即向内</param>
    ''' <param name="endVert">末尾弯点的向量，即向内</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetArcFaceBegAndEndVector(ByVal pts() As PointDouble, ByVal targetSolid As Solid,
                                              ByVal lineAngle As Double, ByVal topZ As Double, ByVal lowZ As Double,
                                               ByRef begVert As XYZ, ByRef endVert As XYZ) As Boolean
        ' Both levels must give exactly two hits. The vectors run from each top hit to the bottom
        ' hit below it, so they follow the face downward.
        Dim topPts As List(Of XYZ) = Nothing
        Dim topIntersects As List(Of XYZ) = Nothing
        GraphicOperation.PointArrayToListXyz(pts, topZ, topPts)
        topIntersects = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(topPts(0), topPts(1)), targetSolid)
        Dim bottomPts As List(Of XYZ) = Nothing
        Dim bottomIntersects As List(Of XYZ) = Nothing
        GraphicOperation.PointArrayToListXyz(pts, lowZ, bottomPts)
        bottomIntersects = GraphicOperation.GetOrderIntersectXyz(Line.CreateBound(bottomPts(0), bottomPts(1)), targetSolid)
        If topIntersects Is Nothing OrElse topIntersects.Count <> 2 Then Return False
        If bottomIntersects Is Nothing OrElse bottomIntersects.Count <> 2 Then Return False
        begVert = bottomIntersects(0) - topIntersects(0)
        endVert = bottomIntersects(1) - topIntersects(1)
        Return True
    End Function

    ''' <summary>
    ''' 计算添加上根边缘的节点。圆柱子网片时，筋计算长度增加一个锚固的长度后，收缩锚固的长度后，筋的长度变短，会导致再次增加锚固后的长度要重新初始化。
    ''' 过程在圆柱中，两端都不添加弯钩，所有的钢筋应保持一样的长度，否则会导致端部都退入一定长度。
    ''' </summary>
    ''' <param name="node">点对象</param>
    ''' <param name="lineVert">柱子向法向量</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AdjustCoordinates(ByVal node As PtClass, ByVal lineVert As XYZ, ByVal cosValue As Double) As PtClass
        ' Targets one cover below the support bottom whatever the bar direction; the signed gap
        ' divided by the cosine moves the point along -lineVert.
        Dim xyz17 As XYZ = node.xyz
        Dim pillarEdge As GraphicsClass = IdentifyNodeSetBoard(xyz17, listAimsPg) '辨别点在板上. 板底  2017.10.10
        If pillarEdge Is Nothing Then Return node
        Dim tempH As Double = pillarEdge.lowHeight - bhc
        Dim changeValue As Double = (tempH - xyz17.Z * 304.8) / cosValue
        Dim newPoint As XYZ = ThreeDCalcClass.GetExpendPt(xyz17, -lineVert, changeValue / 304.8)
        node.xyz = newPoint
        Return node
    End Function

    ''' <summary>
    ''' 计算节点的圆弧
    ''' </summary>
    ''' <param name="oriXyz">起始点</param>
    ''' <param name="spVert">横截面向量</param>
    ''' <param name="lineVert">柱子向量</param>
    ''' <param name="len">长度</param>
    ''' <param name="oriVert">原始面的向量</param>
    ''' <param name="targetSolid"></param>
    ''' <param name="top"></param>
    ''' <param name="low"></param>
    ''' <param name="pfDic"></param>
    ''' <param name="psArr"></param>
    ''' <remarks></remarks>
    Private Sub CalcCurvePt(ByVal oriXyz As XYZ, ByVal spVert As XYZ, ByVal lineVert As XYZ, ByVal len As Double, ByVal oriVert As XYZ, ByVal targetSolid As Solid,
                            ByVal top As Double, ByVal low As Double, ByVal pfDic As Dictionary(Of Integer, SolidFaceParaClass), ByRef psArr() As XYZ)
        ' Seeds with the start only on the first call; a len of 3 or less stops tracing.
        If psArr Is Nothing Then
            ReDim psArr(0)
            psArr(0) = oriXyz
        End If
        If len <= 3.0 Then Exit Sub
        ' The probe length is len divided by the direction's cosine to vertical.
        Dim cosValue As Double = CalcCosValueByVector(lineVert)
        Dim nextPoint As XYZ = ThreeDCalcClass.GetExpendPt(oriXyz, lineVert, len / cosValue) '按照向量的倾斜度，找第二个点。
        Dim no As Integer = -1
        Dim newPoint As XYZ = Nothing
        If GraphicOperation.CalCurveToSolidXyz(Line.CreateBound(oriXyz, nextPoint), targetSolid, newPoint, no) Then
            ' A hit face outside pfDic is stepped back by cover over the sine of the angle to the
            ' original face direction. The point is then checked against the height range and a
            ' minimum of 45 from the previous point, and tracing restarts along oriVert.
            If Not pfDic.ContainsKey(no) Then
                '与原始柱子面不相交的面，只需要判断是否属于原始面的节点
                Dim cValue2 As Double = Math.Abs(Math.Sin(lineVert.AngleTo(oriVert)))
                If cValue2 = 0 Then cValue2 = 1
                newPoint = ThreeDCalcClass.GetExpendPt(newPoint, -lineVert, bhc / cValue2 / 304.8)
                '如果柱中的这段 与 所用面 不相交. 则去除肃面不考虑
                If newPoint.Z < low OrElse newPoint.Z > top Then
                    Exit Sub
                End If
                Dim distance As Double = ThreeDCalcClass.CalcDistance(newPoint, psArr(psArr.Length - 1))
                If distance < 45 Then Exit Sub
                ReDim Preserve psArr(psArr.Length)
                psArr(psArr.Length - 1) = newPoint
                CalcCurvePt(newPoint, spVert, oriVert, len, oriVert, targetSolid, top, low, pfDic, psArr)
                Exit Sub
            End If

            ' Faces in pfDic are handled as in the rectangular tracer, with the same minimum
            ' distance of 45 between points.
            Dim solidFacePara As SolidFaceParaClass = pfDic(no)
            Dim cValue As Double = Math.Abs(Math.Sin(lineVert.AngleTo(solidFacePara.YVector)))
            If lineVert.X <> 0 OrElse lineVert.Y <> 0 Then
                If solidFacePara.normal.X = 0 AndAlso solidFacePara.normal.Y = 0 Then
                    '如果选择的是根竖面,则应与所求面垂直
                    cValue = Math.Abs(Math.Cos(lineVert.AngleTo(solidFacePara.YVector)))
                End If
            End If
            If cValue = 0 Then cValue = 1

            newPoint = ThreeDCalcClass.GetExpendPt(newPoint, -lineVert, bhc / cValue / 304.8)
            '如果柱中的这段 与 所用面 不相交. 则去除肃面不考虑
            If newPoint.Z < low OrElse newPoint.Z > top Then Exit Sub
            Dim distance2 As Double = ThreeDCalcClass.CalcDistance(newPoint, psArr(psArr.Length - 1))
            If distance2 < 45 Then Exit Sub
            ReDim Preserve psArr(psArr.Length)
            psArr(psArr.Length - 1) = newPoint

            ' Tracing continues only while the new face's plan direction equals the layout
            ' direction and the face is not horizontal.
            Dim vect As XYZ = New XYZ(solidFacePara.YVector.X, solidFacePara.YVector.Y, 0.0)
            Dim angle As Double = ThreeDCalcClass.Get3DTwoLineAngle(spVert, vect)
            If angle <> 0 Then
                Exit Sub
            End If
            If solidFacePara.normal.X = 0 AndAlso solidFacePara.normal.Y = 0 Then
                Exit Sub
            End If
            CalcCurvePt(newPoint, spVert, solidFacePara.YVector, len, oriVert, targetSolid, top, low, pfDic, psArr)
        End If
    End Sub

    ''' <summary>
    ''' 获取向量与垂直线夹角的余弦值
    ''' </summary>
    ''' <param name="vert">向量</param>
    ''' <returns>余弦值</returns>
    ''' <remarks></remarks>
    Private Function CalcCosValueByVector(ByVal vert As XYZ) As Double
        ' A horizontal vector gives 0, which is replaced by 1 so callers can divide by the result.
        ' Example: vertical gives 1, and 60° from vertical gives 0.5.
        Dim cosValue As Double = Math.Abs(Math.Cos(vert.AngleTo(New XYZ(0, 0, 1))))
        If cosValue = 0 Then
            cosValue = 1
        End If
        Return cosValue
    End Function

    ''' <summary>
    ''' 求向量和cos的夹角。
    ''' </summary>
    ''' <param name="no">面序号</param>
    ''' <param name="pfDic">切面字典</param>
    ''' <param name="cosValue">改变的夹角</param>
    ''' <param name="vert">向量</param>
    ''' <remarks></remarks>
    Private Sub GetCosValueAndVert(ByVal no As Integer, ByVal pfDic As Dictionary(Of Integer, SolidFaceParaClass), ByRef cosValue As Double, ByRef vert As XYZ)
        ' Leaves the caller's values unchanged unless the face is planar and present in the
        ' dictionary.
        If pfDic.ContainsKey(no) Then
            Dim solidFacePara As SolidFaceParaClass = pfDic(no)
            If TypeOf solidFacePara.pFace IsNot PlanarFace Then Exit Sub
            cosValue = solidFacePara.cosValue '
            vert = solidFacePara.YVector
        End If

    End Sub

    ''' <summary>
    ''' 确定点的顺序直接添加到节点布置
    ''' </summary>
    ''' <param name="listXyz">点序</param>
    ''' <param name="jsj">计算节点</param>
    ''' <param name="gszj">锚固的角度</param>
    ''' <param name="reinInfo">钢筋信息</param>
    ''' <param name="begNode">开始点</param>
    ''' <param name="endNode">结束点</param>
    ''' <remarks></remarks>
    Private Sub SetRebarJSS(ByRef listXyz As List(Of XYZ), ByRef jsj As String, ByRef gszj As String, ByVal reinInfo As ReinInfoAnalyClass, ByVal begNode As RvtNodeExpressClass, ByVal endNode As RvtNodeExpressClass)
        ' Each segment gets its rounded length and an angle class: within 3° of vertical "最小长度",
        ' within 3° of horizontal PerpendicularName, otherwise MarginsName. CalculateTheMergeNode2
        ' then merges these with the end nodes.
        Dim pts() As XYZ = listXyz.ToArray '顶点集
        Dim zjPoint As New XYZ(0, 0, 1) '标准的正方向向量。

        Dim listJJ As New List(Of String)() '节点集合。
        Dim listTan As New List(Of String)() '角度集合。
        For index As Integer = 0 To pts.Count - 2
            Dim pt1 As XYZ = pts(index)
            Dim pt2 As XYZ = pts(index + 1)
            Dim disXy As String = Math.Round(ThreeDCalcClass.CalcDistance(pt1, pt2))
            Dim lineVect As XYZ = (pt2 - pt1).Normalize

            Dim angleXy As Double = ThreeDCalcClass.Get3DTwoLineAngle(lineVect, zjPoint)
            Dim gszjXy As String = ""
            If Math.Abs(angleXy) < 3 OrElse Math.Abs(angleXy - 180) < 3 Then
                gszjXy = "最小长度"
            Else
                If Math.Abs(angleXy - 90) < 3 Then
                    gszjXy = PerpendicularName
                Else
                    gszjXy = MarginsName
                End If
            End If
            listJJ.Add(disXy)
            listTan.Add(gszjXy)
        Next

        CalculateTheMergeNode2(reinInfo, begNode, endNode, listJJ, listTan, listXyz, jsj, gszj)
    End Sub

    ''' <summary>
    ''' 设置节点集数值。
    ''' </summary>
    ''' <param name="listXyz"></param>
    ''' <param name="jsj"></param>
    ''' <param name="gszj"></param>
    ''' <param name="fixEdgeIndex">开始点不平移的点的位置,</param>
    ''' <param name="reinInfo"></param>
    ''' <param name="begNode"></param>
    ''' <param name="endNode"></param>
    ''' <remarks></remarks>
    Private Sub SetRebarJsJ(ByRef listXyz As List(Of XYZ), ByRef jsj As String, ByRef gszj As String, ByVal fixEdgeIndex As Integer, ByVal reinInfo As ReinInfoAnalyClass, ByVal begNode As RvtNodeExpressClass, ByVal endNode As RvtNodeExpressClass)
        ' Each bend's scarf length from CalcTheScarfLen is added to both segments meeting there.
        ' Example: segments 500 and 300 with a scarf of 10 give "510+310". jsj must start empty so
        ' the first length is written without a leading "+".
        Dim pts() As XYZ = listXyz.ToArray
        '获取钢筋的点
        Dim addThick As Double = 0 '增加的厚度。 累计计算。2017.11.1
        Dim zjPoint As New XYZ(0, 0, 1) '标准的正方向向量。

        For index As Integer = 0 To pts.Count - 2
            Dim pt1 As XYZ = pts(index)
            Dim pt2 As XYZ = pts(index + 1)
            '增加就线段内弯折的长度。
            Dim qwZS As Double = 0
            If index + 2 < pts.Count Then
                Dim pt3 As XYZ = pts(index + 2)
                qwZS = CalcTheScarfLen(reinInfo.zj, reinInfo.lb, TransformCxAndRvt.RvtXYZToCxXYZ(pt1), TransformCxAndRvt.RvtXYZToCxXYZ(pt2), TransformCxAndRvt.RvtXYZToCxXYZ(pt3))
            End If
            Dim disXy As String = Math.Round(ThreeDCalcClass.CalcDistance(pt1, pt2) + qwZS + addThick)
            addThick = qwZS
            Dim lineVect As XYZ = pt2 - pt1
            Dim angleXy As Double = ThreeDCalcClass.Get3DTwoLineAngle(lineVect, zjPoint)
            Dim gszjXy As String = ""
            If Math.Abs(angleXy) < 3 OrElse Math.Abs(angleXy - 180) < 3 Then
                gszjXy = "最小长度"
            Else
                If Math.Abs(angleXy - 90) < 3 Then
                    gszjXy = PerpendicularName
                Else
                    gszjXy = MarginsName
                End If
            End If

            If jsj.Length = 0 Then
                jsj = disXy
                gszj = gszjXy
            Else
                jsj &= "+" & disXy
                gszj &= "+" & gszjXy
            End If
        Next
        CalculateTheMergeNode(reinInfo, begNode, endNode, listXyz, jsj, gszj)
    End Sub

    ''' <summary>
    ''' 从支座高度中获取计算所用的bhc值
    ''' </summary>
    ''' <param name="begBasis">端板</param>
    ''' <param name="oriSolidClass"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetBaseBhc(ByVal begBasis As GraphicsClass, ByVal oriSolidClass As SolidParaClass) As Double
        ' Starts from the column cover, replaced by the support's "保护层厚度" when present. A numeric
        ' column-end or beam-end key for the bar direction then takes precedence. colProfile must
        ' be set, which GetAimsIntersectBoard does for every support it keeps.
        Dim colStr As Collection = begBasis.colProfile
        Dim reZj As Double = bhc
        If colStr.Contains("保护层厚度") Then
            reZj = colStr("保护层厚度")
        End If
        If IsPierTowardsUp Then '如果立柱往上锚固
            If colStr.Contains("柱顶保护层厚度") AndAlso IsNumeric(colStr("柱顶保护层厚度")) Then
                reZj = colStr("柱顶保护层厚度")
            ElseIf colStr.Contains("梁顶保护层厚度") AndAlso IsNumeric(colStr("梁顶保护层厚度")) Then
                reZj = colStr("梁顶保护层厚度")
            End If
        ElseIf Not IsPierTowardsUp Then
            If colStr.Contains("柱底保护层厚度") AndAlso IsNumeric(colStr("柱底保护层厚度")) Then
                reZj = colStr("柱底保护层厚度")
            ElseIf colStr.Contains("梁底保护层厚度") AndAlso IsNumeric(colStr("梁底保护层厚度")) Then
                reZj = colStr("梁底保护层厚度")
            End If
        End If
        '特殊处理
        '1.如果当前交叉支座低标高）与计算立柱
        If BoolSameBottomHeightPierAndBoard(IsPierTowardsUp, begBasis, oriSolidClass) Then
            ' When the support end lines up with the column end within 1, the cover is at least
            ' the column cover. Example: support 20 and column 25 give 25.
            reZj = Math.Max(reZj, bhc)
        End If
        Return reZj
    End Function

    ''' <summary>
    ''' 判断两个相接的立柱与支座底面是否相等.主要筋是朝上，还是朝下在判断
    ''' </summary>
    ''' <param name="IsPierTowardsUp"></param>
    ''' <param name="begBasis"></param>
    ''' <param name="oriSolidClass"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BoolSameBottomHeightPierAndBoard(ByVal IsPierTowardsUp As Boolean, ByVal begBasis As GraphicsClass, ByVal oriSolidClass As SolidParaClass) As Boolean
        ' Upward bars compare the support bottom with the original column bottom, and downward
        ' bars the support top with the original top, both within 1.
        If begBasis Is Nothing OrElse oriSolidClass Is Nothing Then Return False
        If IsPierTowardsUp Then
            If Math.Abs(begBasis.lowHeight - oriSolidClass.mBottomH) < 1.0 Then
                Return True
            End If
        Else
            If Math.Abs(begBasis.topHeight - oriSolidClass.mTopH) < 1.0 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 分析钢筋的信息。
    ''' </summary>
    ''' <param name="bhc">保护层厚度</param>
    ''' <param name="gjxx">钢筋信息</param>
    ''' <param name="len">计算长度</param>
    ''' <param name="qbjl">起步距离</param>
    ''' <param name="reinInfo">解析后钢筋信息</param>
    ''' <param name="space">间距</param>
    ''' <param name="remainGJ">剩余钢筋</param>
    ''' <param name="qbNum"></param>
    ''' <remarks></remarks>
    Private Function AnalyzeRebarInfo(ByVal bhc As Integer, ByVal gjxx As String, ByVal len As Double, ByRef qbjl As String, ByRef reinInfo As ReinInfoAnalyClass, ByRef space As Double,
                                      ByRef remainGJ As RemainGjClass, Optional ByVal qbNum As Double = 2.0) As Boolean
        If String.IsNullOrWhiteSpace(gjxx) Then Return False
        reinInfo = AnalyRebarInfo(gjxx)
        ' qbjl comes in as a setting or formula and leaves as the evaluated start distance.
        qbjl = Me.CalcQbjl(qbjl, reinInfo.zj, bhc, reinInfo.JM, True)
        ' Length left after qbNum start distances; zero or less fails. Example: 3000 with a start
        ' distance of 50 leaves 2900.
        Dim isTrue As Double = len - qbNum * CDbl(qbjl)
        If isTrue <= 0 Then Return False
        Select Case reinInfo.style  '1 输入间距 2 输入根数
            ' Style 1 gives a spacing, so the count is the length over the spacing, e.g. 2900/100
            ' = 29. Style 2 gives a count, so the spacing is the length over count−1, e.g. 30 bars
            ' give 100.
            Case 1
                reinInfo.gs = Me.SetNumericalValueByPrecision(calcAccuracy, isTrue / reinInfo.JM)
                space = reinInfo.JM
            Case 2
                reinInfo.JM = Math.Round(isTrue / (reinInfo.gs - 1), 2)
                space = reinInfo.JM
        End Select
        ' Remainder data are built from the same length, spacing and count for the layout helper.
        remainGJ = RemainGjClass.GetRemainClass(isTrue, space, reinInfo.gs)
        Return True
    End Function


    ''' <summary>
    ''' 分析一般的钢筋信息。
    ''' </summary>
    ''' <param name="gjxx"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AnalyRebarInfo(ByVal gjxx As String) As ReinInfoAnalyClass
        ' Parses the base info and fills the remaining fields from the element, the parameters and
        ' the cover settings; unparsable info returns Nothing.
        Dim analyClass As ReinInfoAnalyClass = ReinInfoAnalyClass.AnalyBaseRebarInfo(gjxx)
        If analyClass Is Nothing Then Return Nothing
        analyClass.SetOtherValue(Nothing, CElem, ParamMgr, VgqBhc, ZgjSwfs)
        Return analyClass
    End Function

    ''' <summary>
    ''' 设置公有变量值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetPubValue()
        bhc = CInt(GetValueByName("保护层厚度"))
        ' A cover of 1 or less becomes 2.
        If bhc <= 1 Then bhc = 2
        kzdj = GetValueByName("混泥土强度等级")
        tqd = GetValueByName("抗震锚固等级")
        djjtmjbfl = GetCalcSetValueByName("搭接及接头面积百分率")
        levelEle = RevitFloorClass.GetElemFloorLevel(m_doc, curEle, ListAllLevels) '获取结构构件的板的LEVEL
        ClassName = RevitDBOClass.GetPropertyValue(curEle, "汉字编码", m_doc) '获取构件的名称
        Dim calcZbq As String = GetCalcSetValueByName("柱主筋弯钩")

        ' Hooks are enabled for any setting other than "不执行".
        If calcZbq.Equals("不执行") Then
            isHook = False
        Else
            isHook = True
        End If
        ' Slab-edge cut mode, compared with "是" when the cutting solid is chosen.
        SFABBFG = GetValueByName("是否按板边剪切")
        calcAccuracy = ("0.##")
    End Sub

    ''' <summary>
    ''' 获取调整后的点相对高度。
    ''' </summary>
    ''' <param name="objPs">算出真实高度的对象。其中顶部 或者低部</param>
    ''' <param name="calcPara">带z的计算的参数类</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNewCalcPara(ByVal objPs() As PointDouble, ByVal calcPara As CapCalcParaClass) As CapCalcParaClass
        ' Rebases a layout so it spans a real outline. Each outline point is dropped perpendicular
        ' onto the base line and grouped by the rounded direction from its foot, keeping the
        ' largest and smallest distance for each direction.
        If calcPara Is Nothing Then Return Nothing
        Dim ang As Double = calcPara.mAng
        Dim lowPts() As PointDouble = calcPara.objPs
        Dim gs As Integer = calcPara.gs
        '审核所用,将高度存入 线段到最低线之间的高度及总高度作为计算
        Dim tempDic As New Dictionary(Of Double, Collection)
        For Each pt As PointDouble In objPs
            Dim dist2 As PointDouble = ComponentMath.NormalLineInterSect(pt, lowPts(0), lowPts(1))
            Dim angle As Double = Math.Round(ComponentMath.GetLineAngle(dist2, pt))
            Dim len As Double = ComponentMath.CalcDistance(pt, dist2)
            If tempDic.ContainsKey(angle) Then
                tempDic(angle).Add(len)
            Else
                Dim ts As New Collection
                ts.Add(len)
                tempDic.Add(angle, ts)
            End If
        Next

        '整理,构建lowtopdic.
        Dim reCol As New Collection
        For Each obj As KeyValuePair(Of Double, Collection) In tempDic
            Dim dtmts As Collection = obj.Value
            Dim maxlenarr() As Double = GetColMaxAndMinDoubleValue(dtmts)
            reCol.Add(maxlenarr, obj.Key.ToString)
        Next
        Dim leng As Double = 0
        Dim ptArr() As PointDouble = Nothing
        '无论如何,最后按照 计算数目加一 计算
        If reCol.Count = 1 Then
            Dim lens() As Double = reCol(1)
            leng = lens(0) - lens(1)
            Dim tempPoint1 As PointDouble = ComponentMath.GetExtendPt(lowPts(0), ang, lens(1))
            Dim tempPoint2 As PointDouble = ComponentMath.GetExtendPt(lowPts(1), ang, lens(1))
            ptArr = {tempPoint1, tempPoint2}
        ElseIf reCol.Count = 2 Then
            Dim len1() As Double = reCol(1)
            Dim len2() As Double = reCol(2)
            leng = len1(0) + len2(0)
            Dim lens As Double = Math.Min(len1(1), len2(1))
            Dim tempPoint1 As PointDouble = ComponentMath.GetExtendPt(lowPts(0), ang, -lens)
            Dim tempPoint2 As PointDouble = ComponentMath.GetExtendPt(lowPts(1), ang, -lens)
            ptArr = {tempPoint1, tempPoint2}
        End If
        leng = leng / (gs + 1)
        Return New CapCalcParaClass(ptArr, ang, leng, gs)
    End Function

    ''' <summary>
    ''' 获取 二维数组的 最大值 最小值
    ''' </summary>
    ''' <param name="col"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetColMaxAndMinDoubleValue(ByVal col As Collection) As Double()
        ' The Collection is 1-based; the result is {max, min}.
        Dim maxlen As Double = col(1)
        Dim minlen As Double = col(1)
        For Each it As Double In col
            If it > maxlen Then maxlen = it
            If it < minlen Then minlen = it
        Next
        Return {maxlen, minlen}
    End Function

    ''' <summary>
    ''' 处理xy方向的计算值
    ''' </summary>
    ''' <param name="mLength">长度</param>
    ''' <param name="mWidth">宽度</param>
    ''' <param name="objPs">计算面的顶点</param>
    ''' <param name="xCalc">x方向的计算参数</param>
    ''' <param name="yCalc">y方向的计算参数</param>
    ''' <remarks></remarks>
    Private Sub SetCalcParaOfXY(ByVal mLength As Double, ByVal mWidth As Double, ByVal objPs() As PointDouble, ByRef xCalc As CapCalcParaClass, ByRef yCalc As CapCalcParaClass)
        ' Counts are 0 here. The x parameters take the longer edge as their base and sweep across
        ' the shorter one, while y takes the other edge; on a tie, edge 1–2 is the x base.
        If mLength >= mWidth Then
            Dim plusIndexY() As Integer = {1, 0}
            Dim yAng As Double = ComponentMath.GetLineAngle(objPs(2), objPs(1))
            Dim yLength As Double = mLength
            yCalc = New CapCalcParaClass({objPs(plusIndexY(0)), objPs(plusIndexY(1))}, yAng, yLength, 0)
            Dim plusIndexX() As Integer = {1, 2}
            Dim xAng As Double = ComponentMath.GetLineAngle(objPs(0), objPs(1))
            Dim xLength As Double = mWidth
            xCalc = New CapCalcParaClass({objPs(plusIndexX(0)), objPs(plusIndexX(1))}, xAng, xLength, 0)
        Else
            Dim plusIndexX() As Integer = {1, 2}
            Dim xAng As Double = ComponentMath.GetLineAngle(objPs(0), objPs(1))
            Dim xLength As Double = mWidth
            yCalc = New CapCalcParaClass({objPs(plusIndexX(0)), objPs(plusIndexX(1))}, xAng, xLength, 0)
            Dim plusIndexY() As Integer = {1, 0}
            Dim yAng As Double = ComponentMath.GetLineAngle(objPs(2), objPs(1))
            Dim yLength As Double = mLength
            xCalc = New CapCalcParaClass({objPs(plusIndexY(0)), objPs(plusIndexY(1))}, yAng, yLength, 0)
        End If
    End Sub

    ''' <summary>
    ''' 处理xy方向的计算值
    ''' </summary>
    ''' <param name="mLength">长度</param>
    ''' <param name="mWidth">宽度</param>
    ''' <param name="objPs">计算面的顶点</param>
    ''' <param name="xCalc">x方向的计算参数</param>
    ''' <param name="yCalc">y方向的计算参数</param>
    ''' <remarks></remarks>
    Private Sub SetCalcParaOfXY1(ByVal mLength As Double, ByVal mWidth As Double, ByVal objPs() As PointDouble, ByVal otherObjPs() As PointDouble, ByRef xCalc As CapCalcParaClass, ByRef yCalc As CapCalcParaClass)
        ' Like SetCalcParaOfXY, but adds offsets from the second outline. When matching edge
        ' lengths differ, the perpendicular distances from the reference corners to the other
        ' outline's edges give lenArr {near offset, other length, far offset}, and disLen is the
        ' near one. Equal lengths give {0, length, 0}.
        Dim length1 As Double = Math.Round(ComponentMath.CalcDistance(otherObjPs(0), otherObjPs(1)))
        Dim length2 As Double = Math.Round(ComponentMath.CalcDistance(otherObjPs(1), otherObjPs(2)))
        If mLength >= mWidth Then
            Dim plusIndexY() As Integer = {1, 2}
            Dim yAng As Double = ComponentMath.GetLineAngle(objPs(0), objPs(1))
            Dim yLength As Double = mWidth
            Dim dlen As Double = length1
            Dim vects() As Double = {0, dlen, 0}
            If length1 <> mWidth Then
                Dim rPt1 As PointDouble = ComponentMath.NormalLineInterSect(objPs(1), otherObjPs(1), otherObjPs(2))
                Dim rPt2 As PointDouble = ComponentMath.NormalLineInterSect(objPs(0), otherObjPs(0), otherObjPs(3))
                Dim dlen1 As Double = Math.Round(ComponentMath.CalcDistance(objPs(1), rPt1))
                Dim dlen2 As Double = Math.Round(ComponentMath.CalcDistance(objPs(0), rPt2))
                vects = {dlen1, dlen, dlen2}
            End If
            Dim disLen As Double = vects(0)
            xCalc = New CapCalcParaClass({objPs(plusIndexY(0)), objPs(plusIndexY(1))}, yAng, yLength, vects, disLen)
            Dim plusIndexX() As Integer = {1, 0}
            Dim xAng As Double = ComponentMath.GetLineAngle(objPs(2), objPs(1))
            Dim xLength As Double = mLength
            Dim dlen3 As Double = length2
            Dim vects2() As Double = {0, dlen3, 0}
            If mLength <> length2 Then
                Dim rPt1 As PointDouble = ComponentMath.NormalLineInterSect(objPs(0), otherObjPs(0), otherObjPs(1))
                Dim rPt2 As PointDouble = ComponentMath.NormalLineInterSect(objPs(2), otherObjPs(2), otherObjPs(3))
                Dim dlen1 As Double = Math.Round(ComponentMath.CalcDistance(objPs(0), rPt1))
                Dim dlen2 As Double = Math.Round(ComponentMath.CalcDistance(objPs(2), rPt2))
                vects2 = {dlen1, dlen3, dlen2}
            End If
            disLen = vects2(0)
            yCalc = New CapCalcParaClass({objPs(plusIndexX(0)), objPs(plusIndexX(1))}, xAng, xLength, vects2, disLen)
        Else
            Dim plusIndexX() As Integer = {1, 0}
            Dim xAng As Double = ComponentMath.GetLineAngle(objPs(2), objPs(1))
            Dim xLength As Double = mLength
            Dim dlen3 As Double = length2
            Dim vects2() As Double = {0, dlen3, 0}
            If mLength <> length2 Then
                Dim rPt1 As PointDouble = ComponentMath.NormalLineInterSect(objPs(0), otherObjPs(0), otherObjPs(1))
                Dim rPt2 As PointDouble = ComponentMath.NormalLineInterSect(objPs(2), otherObjPs(2), otherObjPs(3))
                Dim dlen1 As Double = Math.Round(ComponentMath.CalcDistance(objPs(0), rPt1))
                Dim dlen2 As Double = Math.Round(ComponentMath.CalcDistance(objPs(2), rPt2))
                vects2 = {dlen1, dlen3, dlen2}
            End If
            Dim disLen As Double = vects2(0)
            xCalc = New CapCalcParaClass({objPs(plusIndexX(0)), objPs(plusIndexX(1))}, xAng, xLength, vects2, disLen)
            Dim plusIndexY() As Integer = {1, 2}
            Dim yAng As Double = ComponentMath.GetLineAngle(objPs(0), objPs(1))
            Dim yLength As Double = mWidth
            Dim dlen As Double = length1
            Dim vects() As Double = {0, dlen, 0}
            If length1 <> mWidth Then
                Dim rPt1 As PointDouble = ComponentMath.NormalLineInterSect(objPs(1), otherObjPs(1), otherObjPs(2))
                Dim rPt2 As PointDouble = ComponentMath.NormalLineInterSect(objPs(0), otherObjPs(0), otherObjPs(3))
                Dim dlen1 As Double = Math.Round(ComponentMath.CalcDistance(objPs(1), rPt1))
                Dim dlen2 As Double = Math.Round(ComponentMath.CalcDistance(objPs(0), rPt2))
                vects = {dlen1, dlen, dlen2}
            End If
            disLen = vects(0)
            yCalc = New CapCalcParaClass({objPs(plusIndexY(0)), objPs(plusIndexY(1))}, yAng, yLength, vects, disLen)
        End If
    End Sub

    ''' <summary>
    ''' 解析弯折的值。
    ''' </summary>
    ''' <param name="zs">弯折值的描叙公式。如1，2</param>
    ''' <returns>返回非弯折的支数</returns>
    ''' <remarks></remarks>
    Private Function AnalyzeOfHookRebar(ByVal zs As String) As Integer()
        ' Two counts with 2 removed from each, so "4*3" gives {2,1} and "1*1" gives {-1,-1};
        ' callers place ties only for positive counts.
        Dim reZsStr() As String = zs.Split("*"c)
        If reZsStr Is Nothing OrElse reZsStr.Length <> 2 Then
            Return Nothing
        End If
        If Not IsNumeric(reZsStr(0)) OrElse Not IsNumeric(reZsStr(1)) Then
            Return Nothing
        End If
        Dim xG As Integer = CInt(reZsStr(0)) - 2
        Dim yG As Integer = CInt(reZsStr(1)) - 2
        Dim reZsArr() As Integer = {xG, yG}
        Return reZsArr
    End Function

    ''' <summary>
    ''' 预处理弯折的值。朝向的值。
    ''' </summary>
    ''' <param name="objPs"></param>
    ''' <param name="zsArr">计算出的xg,yg个数</param>
    ''' <param name="solidClass">立柱实体相关数据类</param>
    ''' <param name="hxCalc">横向计算参数</param>
    ''' <param name="zxCalc">纵向计算参数</param>
    ''' <remarks></remarks>
    Private Sub PreParaZsValue(ByVal objPs() As PointDouble, ByVal zsArr() As Integer, ByVal solidClass As SolidParaClass, ByRef hxCalc As CapCalcParaClass, ByRef zxCalc As CapCalcParaClass)
        ' objPs is replaced by the cut solid's bottom outline (upward bars) or top outline
        ' (downward) before use.
        If IsPierTowardsUp Then
            objPs = GraphicOperation.GraphyTransOrderPs(solidClass.mLowObj)
        Else
            objPs = GraphicOperation.GraphyTransOrderPs(solidClass.mTopObj)
        End If
        Dim len1 As Double = ComponentMath.CalcDistance(objPs(0), objPs(1))
        Dim len2 As Double = ComponentMath.CalcDistance(objPs(1), objPs(2))
        Dim ang1 As Double = ComponentMath.GetLineAngle(objPs(1), objPs(0))
        Dim ang2 As Double = ComponentMath.GetLineAngle(objPs(2), objPs(1))

        ' If the first edge is longer by more than 1, the vertical count spaces ties across the
        ' second edge's length and the horizontal count across the first edge's. Each starts from
        ' a base edge stretched 2·cover at both ends; otherwise the roles swap. Example: edges 600
        ' and 400 with counts {2,1} give one tie at 200 spacing and two ties at 200 spacing.
        If len1 - len2 > 1.0 Then
            If zsArr(1) > 0 Then
                Dim vect As Integer = zsArr(1)
                Dim lenMix As Double = len2 / (vect + 1)
                Dim pt1 As PointDouble = ComponentMath.GetExtendPt(objPs(0), ang1 + 180, 2 * bhc)
                Dim pt2 As PointDouble = ComponentMath.GetExtendPt(objPs(1), ang1, 2 * bhc)
                zxCalc = New CapCalcParaClass({pt1, pt2}, ang2, lenMix, vect)
            End If
            If zsArr(0) > 0 Then
                Dim gs As Integer = zsArr(0)
                Dim extendMix As Double = len1 / (gs + 1)
                Dim xypt1 As PointDouble = ComponentMath.GetExtendPt(objPs(0), ang2 + 180, 2 * bhc)
                Dim xypt2 As PointDouble = ComponentMath.GetExtendPt(objPs(3), ang2, 2 * bhc)
                hxCalc = New CapCalcParaClass({xypt1, xypt2}, ang1, extendMix, gs)
            End If
        Else
            If zsArr(1) > 0 Then
                Dim gs As Integer = zsArr(1)
                Dim lenMix As Double = len1 / (gs + 1)
                Dim xypt1 As PointDouble = ComponentMath.GetExtendPt(objPs(0), ang2 + 180, 2 * bhc)
                Dim xypt2 As PointDouble = ComponentMath.GetExtendPt(objPs(3), ang2, 2 * bhc)
                zxCalc = New CapCalcParaClass({xypt1, xypt2}, ang1, lenMix, gs)
            End If

            If zsArr(0) > 0 Then
                Dim gs As Integer = zsArr(0)
                Dim extendMix As Double = len2 / (gs + 1)
                Dim pt1 As PointDouble = ComponentMath.GetExtendPt(objPs(0), ang1 + 180, 2 * bhc)
                Dim pt2 As PointDouble = ComponentMath.GetExtendPt(objPs(1), ang1, 2 * bhc)
                hxCalc = New CapCalcParaClass({pt1, pt2}, ang2, extendMix, gs)
            End If
        End If

        '处理斜角的问题  统一转成面方向垂直的值。

        If Math.Abs(solidClass.solid.SurfaceArea - solidClass.cutSolid.SurfaceArea) < 0.0001 Then
            ' An uncut column (surface areas equal within 0.0001) keeps these parameters.
            Return
        End If

        Dim surfaceVect As XYZ = Nothing
        ' Otherwise the cut face pointing up (downward bars) or down (upward bars) is found, and
        ' both parameter sets are rebased on its points.
        If Not IsPierTowardsUp Then
            surfaceVect = New XYZ(0, 0, 1)  '计算的相交面的向量与实体向量相同的面
        Else
            surfaceVect = New XYZ(0, 0, -1)  '计算的相交面的向量与实体向量相同的面
        End If
        Dim surfaceObj As GraphicsBlock = Nothing
        If Not GraphicOperation.GetTheSurfacObjectInTheSameDirection(solidClass.cutSolid, surfaceVect, surfaceObj) Then Return
        '获取转换点,这些点的向量可能不相同
        Dim surfaceObjPs() As PointDouble = Nothing
        LayerObjectClass.UnionTransPsNoSame(surfaceObj, surfaceObjPs)
        hxCalc = GetNewCalcPara(surfaceObjPs, hxCalc)
        zxCalc = GetNewCalcPara(surfaceObjPs, zxCalc)
    End Sub

End Class
