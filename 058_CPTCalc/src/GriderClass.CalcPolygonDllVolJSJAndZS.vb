' Computes quantities for the element held in the class field curEle and writes a formula string
' and a number into the caller's CalcResult. CalcPolygonDllVol yields a volume, while
' CalcPolygonDllJSJ, CalcPolygonDllZS and CalcPolygonDllZSSM yield mould areas. Each method first
' turns the rule list arrRule into an intersect object whose collections hold the element types to
' deduct. It then runs a first intersect pass, and if that pass raises isIntersectFloor, a second
' pass replaces its result. The gross value, less the deductions returned, becomes the result,
' with the class flags IsCantilevelred and IsMouldOfArea choosing area-based or length-based
' formulas. Every method ends with GetDedectionsCheckContent, which receives the collected
' interElems to build the text-table content.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports CptLib
Partial Public Class GriderClass
    Inherits BaseGraphy

    '二级代码:区分是否有覆面层截面的梁模板计算材料(多面体其及更上层代码)
    '文字表格内容
    ''' <summary>
    ''' 多面体计算(产生集合体积的代码)
    ''' </summary>
    ''' <param name="v">梁的体积(测计用的)</param>
    ''' <param name="leftSideArea"></param>
    ''' <param name="rightSideArea"></param>
    ''' <param name="girderLength"></param>
    ''' <param name="IsAnGirder"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="colCrossGrider1"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcPolygonDllVol(ByVal v As Double, ByVal leftSideArea As Double, ByVal rightSideArea As Double, ByVal girderLength As Double, ByVal IsAnGirder As Boolean, ByVal arrRule As ArrayList, ByVal colCrossGrider1 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        '参与让位的图元变量
        Dim oInterElem As New GirderVolInterELem
        '相交图元集合对应的类型
        Dim interElems As New Collection
        'true:梁与暗梁相交，false:梁与其他图元相交
        Dim isGirder = False
        '梁顶标压顶梁优先
        Dim IsGirderTop = False
        '梁与底标压顶梁相交
        Dim isGirderBottom = False
        ' A null or empty arrRule leaves every collection on oInterElem unset and all three flags
        ' False, so the intersect pass below receives nothing to deduct from. Each rule check is
        ' independent, and several rules can be active at once.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '如果规则中有柱则参与相交
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652))) Then '柱
                ' Most branches assign a class-level collection by reference, so oInterElem holds
                ' the same Collection objects that curEle's siblings are stored in, not copies.
                oInterElem.colInterPole = colKQZ
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960))) Then '梁与灯槽模板柱相交
                oInterElem.colInterZM = colZM
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10970))) Then '梁与凹模板柱相交
                ' Unlike the plain assignments, this branch passes colXG through
                ' FilterIntersectElement together with curEle before handing it over. Every such
                ' call in this file passes True as the last argument.
                oInterElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12756))) Then '梁与墙相交
                ' This rule and the two below all hand over the same colTwall. What tells them
                ' apart is the flag each one raises, and the three flags are passed separately to
                ' GetPolygonGirderIntersectVol1.
                oInterElem.colInterTWall = colTwall
                isGirder = True
            End If
            ' Either of two rule strings enables this case, and OrElse stops at the first match.
            ' The same two-key pattern appears for colDLJC and colTXJC below.
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12776))) Then '梁与墙、砖墙相交
                oInterElem.colInterTWall = colTwall
                IsGirderTop = True
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12806))) Then '梁与底标压顶梁相交
                oInterElem.colInterTWall = colTwall
                isGirderBottom = True
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702))) Then '梁与梁相交
                ' colCrossGrider1 comes from the caller, whereas the other sources in this block
                ' are class fields.
                oInterElem.colInterGirder = colCrossGrider1
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678))) Then '梁与板相交
                oInterElem.colInterBoard = colFloor
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8316))) Then '梁与后浇带相交
                oInterElem.colInterHJD = colHJD
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518))) Then
                ' Filtered against curEle like colXG, so only the part of colMtj that the filter
                ' keeps reaches the intersect pass.
                oInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556))) Then
                oInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7602))) Then
                oInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614))) Then
                oInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504))) Then '梁与条形基础相交
                oInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946))) Then '梁与设备基础相交
                oInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12828))) Then '梁与暗梁相交
                oInterElem.colInterTYTG = colTYTG
            End If
            arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12842)) '梁与条形压顶梁相交
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030))) Then '梁与圆形洞口相交
                oInterElem.colInterYZZ = colYZZ
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042))) Then '梁与矩形洞口相交
                oInterElem.colInterYZL = colYZL
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054))) Then '梁与墙圆形洞口相交
                ' This rule and the next both feed oInterElem.colInterYZQ through CopyCollection
                ' instead of replacing the reference. Each of the two rules therefore contributes
                ' to one shared target collection.
                CopyCollection(colYZQ, oInterElem.colInterYZQ)
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066))) Then '梁与墙其它洞口相交
                CopyCollection(colYZNEQ, oInterElem.colInterYZQ)
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082))) Then '梁与圆形通洞口相交
                oInterElem.colInterYZB = colYZB
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094))) Then '梁与艺术弧形墙面洞口相交
                oInterElem.colInterYZYTB = colYZYTB
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110))) Then '梁与矩形通洞口相交
                oInterElem.colInterYZKTB = colYZKTB
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126))) Then '梁与梁顶空洞口相交
                oInterElem.colInterYZLT = colYZLT
            End If
        End If

        '求让去体积信息
        Dim isIntersectFloor As Boolean = False
        ' The first pass returns one deducted volume per element type in a GirderVolInfo. It also
        ' receives interElems, which is later handed to GetDedectionsCheckContent, and
        ' isIntersectFloor, which is checked right after.
        Dim girderInterVolInfo As GirderVolInfo = GetPolygonGirderIntersectVol1(curEle, isGirder, IsGirderTop, isGirderBottom, oInterElem, interElems, countItem, isIntersectFloor)
        If isIntersectFloor Then
            ' The second pass result overwrites girderInterVolInfo completely, so nothing from the
            ' first GirderVolInfo survives into the formula below.
            girderInterVolInfo = GetPolygonGirderIntersectVol2(curEle, isGirder, IsGirderTop, isGirderBottom, oInterElem, interElems, countItem)
        End If

        '非梁元素:结果 = (侧面积或端面积 * 长度 - 梁中各个让位元素相迭加的体积)/1000/1000/1000
        If Not (IsAnGirder) Then
            ' When IsAnGirder is True, this whole block is skipped and calcResult keeps whatever
            ' the caller put in; only the table content is still added. Cantilevered or area-mode
            ' elements go through the frustum test, and all others use side area times length.
            If IsCantilevelred OrElse IsMouldOfArea Then
                ' For a frustum, the average of the two end areas is multiplied by the length.
                ' Example: left 200000, right 300000 and length 5000 give (200000+300000)/2*5000 =
                ' 1.25e9, which divided by 1000 three times is 1.25.
                If IsFrustum(v, leftSideArea, rightSideArea, girderLength) Then
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & CTDbl(leftSideArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4908) & CTDbl(rightSideArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23734) & CTDbl(girderLength / 1000)
                    calcResult.result = (leftSideArea + rightSideArea) / 2 * girderLength / 1000 / 1000 / 1000
                Else
                    ' Otherwise the element's own volume v is used, scaled by 1000 once per length
                    ' dimension.
                    calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7666) & CTDbl(v / 1000 / 1000 / 1000)
                    calcResult.result = v / 1000 / 1000 / 1000
                End If
            Else
                ' Prismatic case: one side area times the length. Example: leftSideArea 240000 and
                ' girderLength 6000 give 240000*6000/1e9 = 1.44, and the formula text shows 0.24
                ' and 6.
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10822) & CTDbl(leftSideArea / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5786) & CTDbl(girderLength / 1000)
                calcResult.result = leftSideArea * girderLength / 1000 / 1000 / 1000
            End If

            ' A zero leftSideArea overrides any branch above, including the frustum one, and
            ' replaces both the formula and the result with the plain volume v.
            If leftSideArea = 0 Then
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7666) & CTDbl(v / 1000 / 1000 / 1000)
                calcResult.result = v / 1000 / 1000 / 1000
            End If

            ' The deduction terms are appended to the formula in this label order, which differs
            ' from the order of the sum on the next line. Adding a deduction type therefore means
            ' editing both lines, and keeping each label beside its own field.
            calcResult.formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11170) & CTDbl(girderInterVolInfo.interYZZVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(girderInterVolInfo.interYZLVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(girderInterVolInfo.interYZQVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(girderInterVolInfo.InterYZNEQVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(girderInterVolInfo.interYZBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) & CTDbl(girderInterVolInfo.interYZYTBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) & CTDbl(girderInterVolInfo.interYZKTBVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) & CTDbl(girderInterVolInfo.interYZLTVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13966) & CTDbl(girderInterVolInfo.interXGVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14112) & CTDbl(girderInterVolInfo.interZMVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(girderInterVolInfo.interDLJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7754) & CTDbl(girderInterVolInfo.interJSJVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) & CTDbl(girderInterVolInfo.interMTJVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(girderInterVolInfo.interJCLVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) & CTDbl(girderInterVolInfo.interTXJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) & CTDbl(girderInterVolInfo.interSBJCVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14130) & CTDbl(girderInterVolInfo.interPoleVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14146) & CTDbl(girderInterVolInfo.interHJDVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14166) & CTDbl(girderInterVolInfo.interGirderVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14182) & CTDbl(girderInterVolInfo.interTWallVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14200) & CTDbl(girderInterVolInfo.interBoardVol / 1000 / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14216) & CTDbl(girderInterVolInfo.interTYTGVol / 1000 / 1000 / 1000)
            ' All deductions are summed in raw units and scaled once by 1000 three times. Example:
            ' a gross 1.44 with only interPoleVol at 90000000 gives 1.44 - 0.09 = 1.35.
            calcResult.result -= (girderInterVolInfo.interYZZVol + girderInterVolInfo.interYZLVol + girderInterVolInfo.interYZQVol + girderInterVolInfo.InterYZNEQVol + girderInterVolInfo.interYZBVol + girderInterVolInfo.interYZYTBVol + girderInterVolInfo.interYZKTBVol + girderInterVolInfo.interYZLTVol + girderInterVolInfo.interXGVol + girderInterVolInfo.interZMVol + girderInterVolInfo.interPoleVol + girderInterVolInfo.interHJDVol + girderInterVolInfo.interTWallVol + girderInterVolInfo.interGirderVol + girderInterVolInfo.interBoardVol + girderInterVolInfo.interTYTGVol + girderInterVolInfo.interDLJCVol + girderInterVolInfo.interJSJVol + girderInterVolInfo.interMTJVol + girderInterVolInfo.interJCLVol + girderInterVolInfo.interTXJCVol + girderInterVolInfo.interSBJCVol) / 1000 / 1000 / 1000
        End If

        '获取图元：文字表格内容
        GetDedectionsCheckContent(curEle, interElems, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 多面体计算(产生集合模板面积的代码)
    ''' </summary>
    ''' <param name="mouldFace"></param>
    ''' <param name="dtface"></param>
    ''' <param name="listSideFace"></param>
    ''' <param name="lowestFace"></param>
    ''' <param name="dtArea"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="colCrossGrider1"></param>
    ''' <param name="colCrossGrider2"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcPolygonDllJSJ(ByVal mouldFace As Collection, ByVal dtface As Collection, ByVal listSideFace As List(Of Face), ByVal lowestFace As Face, ByVal girderLength As Double, ByVal mouldArea As Double, ByVal mouldLen As Double, ByVal lowestLen As Double, ByVal lowestArea As Double, ByVal dtArea As Double, ByVal arrRule As ArrayList, ByVal colCrossGrider1 As Collection, ByVal colCrossGrider2 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Only column, wall and girder rules are read here. The girder rule hands over both
        ' crossing collections supplied by the caller.
        Dim oInterElem As New GirderModuleInterElem
        '相交图元集合对应的类型
        Dim interElems As New Collection
        ' A null or empty rule list leaves all three collections unset before the area pass.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '如果规则中有柱则参与相交
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652))) Then '柱
                oInterElem.colInterPole = colKQZ
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660))) Then '墙
                oInterElem.colInterTWall = colTwall
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702))) Then '梁与梁相交
                oInterElem.colInterGirder1 = colCrossGrider1
                oInterElem.colInterGirder2 = colCrossGrider2
            End If
        End If

        '获取模板面积及相应元素
        Dim isIntersectFloor As Boolean = False '控制轮廓运算的变量
        ' The sixth argument False, passed to both area passes, is what separates this method from
        ' CalcPolygonDllZS and CalcPolygonDllZSSM, which pass True.
        Dim girderInterDtInfor As GirderModuleInfo = GetPolygonGirderIntersectMouldArea1(curEle, False, mouldFace, dtface, oInterElem, False, lowestFace, dtArea, interElems, countItem, isIntersectFloor)
        ' When the first pass flags the floor case, the mould geometry is rebuilt first and the
        ' area pass is then run again.
        If isIntersectFloor Then '相交的所有运算
            Dim tmpSideFace As New List(Of Face)
            Dim curves As New List(Of Curve)
            ' mysol is built once up front but is used only by the mid-line and solid-only
            ' overloads below.
            Dim mysol = CreationClass.CreateGirderSolid(curEle)
            ' Three routes, repeated unchanged in both sibling methods. A FamilyInstance or Wall
            ' with a LocationCurve uses the overload that takes m_app and the lengths; every other
            ' case takes its mid-line from GetMidLine1 and switches to area mode.
            If TypeOf (curEle) Is FamilyInstance OrElse TypeOf (curEle) Is Wall Then
                If curEle.location IsNot Nothing Then
                    If TypeOf (curEle.location) Is LocationCurve Then
                        ' The literal 0 sits between mouldLen and mouldArea, and the same constant
                        ' is passed at this position in all three methods.
                        GetPolygonGirderMBLength2(m_app, curEle, mouldLen, 0, mouldArea, mouldFace, lowestFace, lowestLen, lowestArea, dtface)
                    Else
                        GetMidLine1(curEle, curves)
                        ' IsMouldOfArea is a class member that is raised here and not cleared
                        ' anywhere in this file. CalcPolygonDllVol, CalcPolygonDllZS and
                        ' CalcPolygonDllZSSM all read it to choose area-based results.
                        IsMouldOfArea = True
                        ' If GetMidLine1 found curves, the curve overload is used; with an empty
                        ' list, GetPolygonGirderMBLength3 works from the solid alone.
                        If curves.Count > 0 Then
                            GetPolygonGirderMBLength2(curEle, mysol, curves, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace, dtface)
                        Else
                            GetPolygonGirderMBLength3(curEle, mysol, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace)
                        End If
                    End If
                Else
                    ' An element of the right type but with no location takes the same mid-line
                    ' route as a non-curve location.
                    GetMidLine1(curEle, curves)
                    IsMouldOfArea = True
                    If curves.Count > 0 Then
                        GetPolygonGirderMBLength2(curEle, mysol, curves, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace, dtface)
                    Else
                        GetPolygonGirderMBLength3(curEle, mysol, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace)
                    End If
                End If
            Else
                ' Any element that is neither a FamilyInstance nor a Wall takes the mid-line route
                ' as well.
                GetMidLine1(curEle, curves)
                IsMouldOfArea = True
                If curves.Count > 0 Then
                    GetPolygonGirderMBLength2(curEle, mysol, curves, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace, dtface)
                Else
                    GetPolygonGirderMBLength3(curEle, mysol, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace)
                End If
            End If

            ' The second pass runs with the rebuilt faces and replaces the first pass result.
            girderInterDtInfor = GetPolygonGirderIntersectMouldArea2(curEle, False, mouldFace, dtface, oInterElem, False, lowestFace, dtArea, interElems, countItem)
        End If
        ' The formula text lists the height, then the length, then the column, wall and girder
        ' deductions, in the same order as the subtraction below.
        calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5776) & CTDbl((UpHeight - zcDownHeight) / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23752) & CTDbl(girderLength / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4854) & CTDbl(girderInterDtInfor.interPoleModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(girderInterDtInfor.interTWallModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(girderInterDtInfor.interGirderModule)
        ' The gross area is (UpHeight - zcDownHeight)/1000 times girderLength/1000. The deductions
        ' are subtracted as returned, with no scaling. Example: UpHeight 3000, zcDownHeight 600
        ' and girderLength 5000 give 2.4*5 = 12, minus the three deductions.
        calcResult.result = (UpHeight - zcDownHeight) / 1000 * (girderLength / 1000) - girderInterDtInfor.interPoleModule - girderInterDtInfor.interTWallModule - girderInterDtInfor.interGirderModule

        '获取图元：文字表格内容
        GetDedectionsCheckContent(listSideFace, interElems, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 多面体计算(产生集合模板面积的代码)
    ''' </summary>
    ''' <param name="mouldFace"></param>
    ''' <param name="dtface"></param>
    ''' <param name="listSideFace"></param>
    ''' <param name="lowestFace"></param>
    ''' <param name="dtArea"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="colCrossGrider1"></param>
    ''' <param name="colCrossGrider2"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcPolygonDllZS(ByVal mouldFace As Collection, ByVal dtface As Collection, ByVal listSideFace As List(Of Face), ByVal lowestFace As Face, ByVal girderLength As Double, ByVal mouldArea As Double, ByVal mouldLen As Double, ByVal lowestLen As Double, ByVal lowestArea As Double, ByVal dtArea As Double, ByVal arrRule As ArrayList, ByVal colCrossGrider1 As Collection, ByVal colCrossGrider2 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' The rule handling matches CalcPolygonDllJSJ: column, wall and both crossing-girder
        ' collections.
        Dim oInterElem As New GirderModuleInterElem
        '相交图元集合对应的类型
        Dim interElems As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '如果规则中有柱则参与相交
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652))) Then '柱
                oInterElem.colInterPole = colKQZ
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660))) Then '墙
                oInterElem.colInterTWall = colTwall
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702))) Then '梁与梁相交
                oInterElem.colInterGirder1 = colCrossGrider1
                oInterElem.colInterGirder2 = colCrossGrider2
            End If
        End If

        '获取模板面积及相应元素
        Dim isIntersectFloor As Boolean = False '控制轮廓运算的变量
        ' True as the sixth argument, on both passes, is what separates this from
        ' CalcPolygonDllJSJ.
        Dim girderInterDtInfor As GirderModuleInfo = GetPolygonGirderIntersectMouldArea1(curEle, False, mouldFace, dtface, oInterElem, True, lowestFace, dtArea, interElems, countItem, isIntersectFloor)

        If isIntersectFloor Then '相交的所有运算
            Dim tmpSideFace As New List(Of Face)
            Dim curves As New List(Of Curve)
            Dim mysol = CreationClass.CreateGirderSolid(curEle)
            If TypeOf (curEle) Is FamilyInstance OrElse TypeOf (curEle) Is Wall Then
                If curEle.location IsNot Nothing Then
                    If TypeOf (curEle.location) Is LocationCurve Then
                        ' Length route: mouldLen and lowestLen are passed in here, and mouldLen
                        ' feeds the length-based result further down.
                        GetPolygonGirderMBLength2(m_app, curEle, mouldLen, 0, mouldArea, mouldFace, lowestFace, lowestLen, lowestArea, dtface)
                    Else
                        GetMidLine1(curEle, curves)
                        ' Raising IsMouldOfArea here makes the result below use mouldArea instead
                        ' of mouldLen times girderLength.
                        IsMouldOfArea = True
                        If curves.Count > 0 Then
                            GetPolygonGirderMBLength2(curEle, mysol, curves, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace, dtface)
                        Else
                            GetPolygonGirderMBLength3(curEle, mysol, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace)
                        End If
                    End If
                Else
                    GetMidLine1(curEle, curves)
                    IsMouldOfArea = True
                    If curves.Count > 0 Then
                        GetPolygonGirderMBLength2(curEle, mysol, curves, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace, dtface)
                    Else
                        GetPolygonGirderMBLength3(curEle, mysol, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace)
                    End If
                End If
            Else
                GetMidLine1(curEle, curves)
                IsMouldOfArea = True
                If curves.Count > 0 Then
                    GetPolygonGirderMBLength2(curEle, mysol, curves, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace, dtface)
                Else
                    GetPolygonGirderMBLength3(curEle, mysol, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace)
                End If
            End If

            ' The second pass replaces girderInterDtInfor, so the deductions below come only from
            ' it.
            girderInterDtInfor = GetPolygonGirderIntersectMouldArea2(curEle, False, mouldFace, dtface, oInterElem, True, lowestFace, dtArea, interElems, countItem)
        End If
        '非梁元素:结果 = (侧面积mouldArea * 长度)
        If (IsCantilevelred) OrElse IsMouldOfArea Then
            ' Area mode, forced either by IsCantilevelred or by IsMouldOfArea, uses mouldArea
            ' alone, scaled by 1000 twice.
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(mouldArea / 1000 / 1000)
            calcResult.result = mouldArea / 1000 / 1000
        Else
            calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14408) & CTDbl(mouldLen / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5786) & CTDbl(girderLength / 1000)
            ' Length mode multiplies the mould length by the girder length. Example: mouldLen 1200
            ' and girderLength 5000 give 1.2*5 = 6.
            calcResult.result = mouldLen / 1000 * girderLength / 1000
        End If

        ' The deduction labels appear in the order column, girder, wall, while the subtraction on
        ' the next line lists column, wall, girder; each label must stay beside its own field.
        calcResult.formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(girderInterDtInfor.interPoleModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(girderInterDtInfor.interGirderModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(girderInterDtInfor.interTWallModule)
        ' The deductions come back already in result units and are subtracted without the /1000
        ' scaling applied to the gross value.
        calcResult.result += -girderInterDtInfor.interPoleModule - girderInterDtInfor.interTWallModule - girderInterDtInfor.interGirderModule

        '获取图元：文字表格内容
        GetDedectionsCheckContent(listSideFace, interElems, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    ''' <summary>
    ''' 多面体计算(产生集合模板面积的代码)
    ''' </summary>
    ''' <param name="mouldFace"></param>
    ''' <param name="dtface"></param>
    ''' <param name="listSideFace"></param>
    ''' <param name="lowestFace"></param>
    ''' <param name="dtArea"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="colCrossGrider1"></param>
    ''' <param name="colCrossGrider2"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="countItem"></param>
    ''' <remarks></remarks>
    Private Sub CalcPolygonDllZSSM(ByVal mouldFace As Collection, ByVal dtface As Collection, ByVal listSideFace As List(Of Face), ByVal lowestFace As Face, ByVal girderLength As Double, ByVal mouldArea As Double, ByVal mouldLen As Double, ByVal lowestLen As Double, ByVal lowestArea As Double, ByVal dtArea As Double, ByVal IsAnGirder As Boolean, ByVal arrRule As ArrayList, ByVal colCrossGrider1 As Collection, ByVal colCrossGrider2 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Same structure as CalcPolygonDllZS, plus the IsAnGirder parameter, which can skip the
        ' whole result step.
        Dim oInterElem As New GirderModuleInterElem
        '相交图元集合对应的类型
        Dim interElems As New Collection
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '如果规则中有柱则参与相交
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4652))) Then '柱
                oInterElem.colInterPole = colKQZ
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660))) Then '墙
                oInterElem.colInterTWall = colTwall
            End If
            If (arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702))) Then '梁与梁相交
                oInterElem.colInterGirder1 = colCrossGrider1
                oInterElem.colInterGirder2 = colCrossGrider2
            End If
        End If

        '获取模板面积及相应元素
        Dim isIntersectFloor As Boolean = False '控制轮廓运算的变量
        ' True as the sixth argument, exactly as in CalcPolygonDllZS.
        Dim girderInterDtInfor As GirderModuleInfo = GetPolygonGirderIntersectMouldArea1(curEle, False, mouldFace, dtface, oInterElem, True, lowestFace, dtArea, interElems, countItem, isIntersectFloor)
        If isIntersectFloor Then '相交的所有运算
            Dim tmpSideFace As New List(Of Face)
            Dim curves As New List(Of Curve)
            Dim mysol = CreationClass.CreateGirderSolid(curEle)
            If TypeOf (curEle) Is FamilyInstance OrElse TypeOf (curEle) Is Wall Then
                If curEle.location IsNot Nothing Then
                    If TypeOf (curEle.location) Is LocationCurve Then
                        GetPolygonGirderMBLength2(m_app, curEle, mouldLen, 0, mouldArea, mouldFace, lowestFace, lowestLen, lowestArea, dtface)
                    Else
                        GetMidLine1(curEle, curves)
                        ' This switch to area mode persists on the class, so later calls in this
                        ' class also see IsMouldOfArea as True.
                        IsMouldOfArea = True
                        If curves.Count > 0 Then
                            GetPolygonGirderMBLength2(curEle, mysol, curves, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace, dtface)
                        Else
                            GetPolygonGirderMBLength3(curEle, mysol, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace)
                        End If
                    End If
                Else
                    GetMidLine1(curEle, curves)
                    IsMouldOfArea = True
                    If curves.Count > 0 Then
                        GetPolygonGirderMBLength2(curEle, mysol, curves, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace, dtface)
                    Else
                        GetPolygonGirderMBLength3(curEle, mysol, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace)
                    End If
                End If
            Else
                GetMidLine1(curEle, curves)
                IsMouldOfArea = True
                If curves.Count > 0 Then
                    GetPolygonGirderMBLength2(curEle, mysol, curves, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace, dtface)
                Else
                    GetPolygonGirderMBLength3(curEle, mysol, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, tmpSideFace)
                End If
            End If

            ' The second pass result replaces the first, even when IsAnGirder later means the
            ' result step is skipped.
            girderInterDtInfor = GetPolygonGirderIntersectMouldArea2(curEle, False, mouldFace, dtface, oInterElem, True, lowestFace, dtArea, interElems, countItem)
        End If

        '非梁元素:结果 = (侧面积mouldArea * 长度)
        If Not (IsAnGirder) Then
            ' Only reached when IsAnGirder is False; otherwise calcResult is left as the caller
            ' passed it, and only the table content is added.
            If (IsCantilevelred) OrElse IsMouldOfArea Then
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4952) & CTDbl(mouldArea / 1000 / 1000)
                calcResult.result = mouldArea / 1000 / 1000
            Else
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14408) & CTDbl(mouldLen / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5786) & CTDbl(girderLength / 1000)
                ' Example: mouldLen 800 and girderLength 4000 give 0.8*4 = 3.2 before the
                ' deductions.
                calcResult.result = mouldLen / 1000 * girderLength / 1000
            End If

            calcResult.formula &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(girderInterDtInfor.interPoleModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(girderInterDtInfor.interGirderModule) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(girderInterDtInfor.interTWallModule)
            ' The deductions are subtracted only inside the non-girder branch, so with IsAnGirder
            ' set, no column, wall or girder deduction touches the result.
            calcResult.result += -girderInterDtInfor.interPoleModule - girderInterDtInfor.interTWallModule - girderInterDtInfor.interGirderModule
        End If

        '获取图元：文字表格内容
        GetDedectionsCheckContent(listSideFace, interElems, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
