' Computes decoration surface quantities for a selected beam, wall opening or LC polyline and
' writes a formula string and a numeric result into a CalcResult. Each of the four routines first
' turns the rule list into the deduction collections it will use (column sets, wall sets, beams,
' stair area). It then calls shared helpers that measure the length or area those elements cover
' and add details to a summary collection. The covered amounts are taken off a gross
' length-times-height figure, scaled by xs, and the stair area is subtracted last. Each routine
' ends with GetDedectionsCheckContent, which receives the summary data and the finished result, so
' it must run after formula and result are set.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports CptLib
Imports GraphicsMathLib
Imports CommonLib
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase
    '所有柱
    '所有构造柱
    '所有圈梁
    '所有梁
    '所有楼板
    '所有填充墙
    '所有墙

    '先选择梁，根据梁计算，规则里有梁
    Private Sub CalcLcTopBottomArea2(ByVal girderElem As Element,
                                     ByVal len As Double,
                                     ByVal GirderHeight As Double, ByVal GirderWidth As Double,
                                     ByVal xs As Double,
                                     ByVal isRect As Boolean, ByVal arrRule As ArrayList,
                                     ByVal stairArea As Double,
                                     ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Beam-based routine: the result counts the beam height twice (two sides) and the beam
        ' width twice (two faces) over the net beam length, scales by xs, then subtracts the stair
        ' area and the per-item areas returned in dicTiGan.
        Dim girderArea As Double = 0
        Dim dicTiGan As Collection = Nothing
        Dim startArea As Double = 0

        Dim colPoleK As Collection = Nothing
        Dim colPoleQ As Collection = Nothing
        Dim colPoleKQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colPoleKQG As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colQwall As Collection = Nothing
        Dim colTQ As Collection = Nothing
        Dim colGirder As Collection = Nothing

        Dim summaryData As New Collection
        ' Each rule keyword switches on one shared member collection; a missing keyword leaves
        ' that collection Nothing, so a Nothing or empty arrRule means no element deductions and
        ' startArea stays 0.
        If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then

            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Zhu)) Then
                colPoleK = colKPole
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_ZhouLian)) Then
                colPoleQ = colQPole
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_GouZaoZhu)) Then
                colPoleG = colGPole
            End If
            ' The three column-type sets chosen above are combined in two steps into colPoleKQG,
            ' and only that combined collection is passed on to the column helper.
            AddTwoCollection(colPoleK, colPoleQ, colPoleKQ)
            AddTwoCollection(colPoleKQ, colPoleG, colPoleKQG)
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_TianChongQiang)) Then
                colTwall = Me.colTwall
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Qiang)) Then
                colQwall = Me.colQwall
            End If
            ' Both wall sets are combined into colTQ for CalcLCWallLen in the same way.
            AddTwoCollection(colTwall, colQwall, colTQ)

            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Liang)) Then
                colGirder = Me.colGirder
            End If
            ''扣减楼梯
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_LouTi)) Then
                ' Stair area is subtracted only when the stair rule is present; otherwise it stays
                ' 0 and drops out of the result.
                startArea = stairArea
            End If
        End If

        Dim b1Sum As Double = 0
        Dim b2Sum As Double = 0
        Dim ggb_Top As Double = 0
        Dim ggb_Left As Double = 0

        '门洞所在砖墙的厚度
        Dim girderUHeight As Integer = 0
        Dim girderDHeight As Integer = 0
        ' Top and bottom elevations are read only when an element is given; otherwise both stay 0
        ' and reach CalcOverLenByPole as 0.
        If (Not girderElem Is Nothing) Then
            '门洞所在砖墙的厚度'获取顶面底面标高
            ElevationLib.MemoryProperDataClass.GetQFUDHeight(PubModule.m_doc, girderElem, girderUHeight, girderDHeight)

        End If

        '柱子
        Dim poleGraphy As CadLib.GraphicsBlock() = Nothing
        ' CalcOverLenByPole returns the length covered by columns and also hands back their
        ' outlines in poleGraphy, which the wall and beam helpers below receive, so it has to run
        ' before them.
        b1Sum = CalcOverLenByPole(colPoleKQG, girderElem, girderUHeight, girderDHeight, poleGraphy, summaryData)
        '墙
        Dim b2 As Double = 0
        ' The wall-covered length comes back through the ByRef b2, not as a return value.
        CalcLCWallLen(colTQ, girderElem, b2, poleGraphy, summaryData)
        b2Sum = b2


        '覆盖梁边长度
        Dim sgLen, egLen As Collection
        Dim sgLen1, egLen1 As Double
        sgLen = Nothing : egLen = Nothing
        sgLen1 = 0 : egLen1 = 0
        Dim outGH As Double = 0
        Dim outGW As Double = 0
        ' Beam cover lengths are measured only when an element exists. GetComponentLineGraphy runs
        ' first because CalcLCGriderSublen then reads the member CurGraphy. With no element,
        ' ggb_Top and egLen1 stay 0.
        If (Not girderElem Is Nothing) Then

            '获取lcGraphy
            ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)

            '获取梁梁端截面的垂直宽度outGW
            ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girderElem, outGW, outGH, Nothing)

            ' ggb_Top is later taken off the side-face length and egLen1 off the top/bottom-face
            ' length, so the two face types can lose different covered lengths.
            CalcLCGriderSublen(colGirder, CurGraphy, girderElem, CInt(outGH), CInt(outGW), 0, len, 0, ggb_Top, ggb_Left, poleGraphy, sgLen, egLen, summaryData, sgLen1, egLen1)
        End If

        ' This call reads CurGraphy as it stands and returns dicTiGan as a flat collection, which
        ' is read below in groups of five entries.
        GetLCThreeFourCrossArea(colGirder, CurGraphy, girderElem, CInt(outGH), CInt(outGW), 0, 0, 0, 0, girderArea, poleGraphy, Nothing, dicTiGan, 0, 0)

        ' A non-rectangular section yields an empty formula and a result of 0; only rectangular
        ' sections get a computed area.
        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0
        Else

            calcResult.formula = "L" & CTDbl(len / 1000) &
                "-L1=" & CTDbl(b1Sum / 1000) &
                "-L2=" & CTDbl(b2Sum / 1000) &
                "-L3=" & CTDbl(ggb_Top / 1000) &
                "；H=" & GirderHeight / 1000 &
                ";L" & CTDbl(len / 1000) &
                "-L1=" & CTDbl(b1Sum / 1000) &
                "-L2=" & CTDbl(b2Sum / 1000) &
                "-L3=" & CTDbl(egLen1 / 1000) &
                "；B=" & CTDbl(GirderWidth / 1000) &
                "；XS=" & CTDbl(xs) &
                "-S2=" & CTDbl(startArea / 1000 / 1000)

            ' Example: len 6000, b1Sum 400, b2Sum 200, ggb_Top 300, egLen1 0, height 500, width
            ' 250, xs 1, no stair: 5100*1000/1e6 = 5.1 plus 5400*500/1e6 = 2.7 gives 7.8.
            calcResult.result =
                (len - b1Sum - b2Sum - ggb_Top) *
                (GirderHeight * 2) / 1000 / 1000 * xs +
                (len - b1Sum - b2Sum - egLen1) *
                (GirderWidth * 2) / 1000 / 1000 * xs -
                startArea / 1000 / 1000

            Dim bFormula As String = ""
            Dim bResult As Double = 0
            ' For each five-entry group, entry c is a multiplier and entry c+1 an area. For
            ' example, the group (2, 150000) appends "0.15X2；" and subtracts 0.3 from the result.
            If Not dicTiGan Is Nothing AndAlso dicTiGan.Count > 0 Then
                For c = 1 To dicTiGan.Count Step 5
                    bFormula = bFormula + (CTDbl(dicTiGan(c + 1) / 1000 / 1000) & "X" & CStr(dicTiGan(c)) & "；")

                    bResult = bResult + dicTiGan(c + 1) * CDbl(dicTiGan(c)) / 1000 / 1000
                Next
            End If
            ' Drops the trailing "；" and wraps the list in parentheses, so it is appended to the
            ' formula as one subtracted group.
            If (Not bFormula Is Nothing) AndAlso bFormula.Length > 0 Then
                bFormula = "(" + bFormula.Substring(0, bFormula.Length - 1) + ")"
            End If
            calcResult.formula = calcResult.formula + bFormula
            calcResult.result = calcResult.result - bResult

        End If

        '检测查改
        GetDedectionsCheckContent(Me.curEle, summaryData, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    '无梁，选择墙洞，覆盖梁、板下表面、上表面
    Private Sub CalcLcAndFlArea(ByVal girderElem As Element,
                                ByVal girderLineGraphy As CadLib.GraphicsBlock,
                                ByVal len As Double,
                                ByVal GirderHeight As Double, ByVal GirderWidth As Double,
                                ByVal xs As Double,
                                ByVal isRect As Boolean, ByVal arrRule As ArrayList,
                                ByVal stairArea As Double,
                                ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Opening-based routine: one height H, held in fLCoverArea, is multiplied by the net
        ' length and xs. H depends on the element kind and is computed only when the LouTi1 rule
        ' is present.
        Dim startArea As Double = 0

        Dim colPoleK As Collection = Nothing
        Dim colPoleQ As Collection = Nothing
        Dim colPoleKQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colPoleKQG As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colQwall As Collection = Nothing
        Dim colTQ As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colFL As Collection = Nothing
        Dim isFL As Boolean = False

        Dim summaryData As New Collection
        If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then

            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Zhu)) Then
                colPoleK = colKPole
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_ZhouLian)) Then
                colPoleQ = colQPole
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_GouZaoZhu)) Then
                colPoleG = colGPole
            End If
            AddTwoCollection(colPoleK, colPoleQ, colPoleKQ)
            AddTwoCollection(colPoleKQ, colPoleG, colPoleKQG)
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_TianChongQiang)) Then
                colTwall = Me.colTwall
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Qiang)) Then
                colQwall = Me.colQwall
            End If
            AddTwoCollection(colTwall, colQwall, colTQ)

            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Liang)) Then
                colGirder = Me.colGirder
            End If
            ' The LouTi1 keyword sets isFL, which enables the cover-height branch below; colFL is
            ' what GetFLHeight measures against.
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_LouTi1)) Then
                isFL = True
                colFL = Me.colFL
            End If

            ''扣减楼梯
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_LouTi)) Then
                startArea = stairArea
            End If
        End If

        Dim b1Sum As Double = 0
        Dim b2Sum As Double = 0
        Dim ggb_Top As Double = 0
        Dim ggb_Left As Double = 0

        '门洞所在砖墙的厚度
        Dim girderUHeight As Integer = 0
        Dim girderDHeight As Integer = 0
        If (Not girderElem Is Nothing) Then
            '门洞所在砖墙的厚度'获取顶面底面标高
            ElevationLib.MemoryProperDataClass.GetQFUDHeight(PubModule.m_doc, girderElem, girderUHeight, girderDHeight)

        End If

        '柱子
        Dim poleGraphy As CadLib.GraphicsBlock() = Nothing
        b1Sum = CalcOverLenByPole(colPoleKQG, girderElem, girderUHeight, girderDHeight, poleGraphy, summaryData)
        '墙
        Dim b2 As Double = 0
        CalcLCWallLen(colTQ, girderElem, b2, poleGraphy, summaryData)

        b2Sum = b2


        '覆盖梁边长度
        Dim sgLen, egLen As Collection
        Dim sgLen1, egLen1 As Double
        sgLen = Nothing : egLen = Nothing
        sgLen1 = 0 : egLen1 = 0
        Dim outGH As Double = 0
        Dim outGW As Double = 0
        ' Same beam cover measurement as in the beam routine; here only ggb_Top and egLen are used
        ' afterwards.
        If (Not girderElem Is Nothing) Then

            '获取lcGraphy
            ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girderElem)

            '获取梁梁端截面的垂直宽度outGW
            ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girderElem, outGW, outGH, Nothing)

            CalcLCGriderSublen(colGirder, CurGraphy, girderElem, CInt(outGH), CInt(outGW), 0, len, 0, ggb_Top, ggb_Left, poleGraphy, sgLen, egLen, summaryData, sgLen1, egLen1)
        End If

        Dim fLCoverArea As Double = 0

        ' These resets happen after the column and beam helpers have already used the elevations.
        ' GirderHeight and GirderWidth here are the parameters (VB names ignore case), so the
        ' values passed in are replaced. Without isFL or an element, H stays 0 and the length term
        ' of the result is 0.
        girderHeight = 0
        fLCoverArea = 0
        girderUHeight = 0
        girderDHeight = 0
        girderWidth = 0
        If isFL AndAlso Not girderElem Is Nothing Then
            ' scriptName is the element's class name under the beam naming set. It is compared
            ' with the wall-opening and column names only when the element is not a main girder; a
            ' column match leaves H at 0.
            Dim scriptName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(girderElem, PubModule.m_doc, BaoWenWordContent.JianMoMingCheng_Liang)

            Dim judge As New Judgement()
            ' For a main girder, xs is replaced by the girder's own coefficient, and H becomes the
            ' girder height plus the extra height from GetFLHeight against colFL.
            If judge.IsMainGirder(PubModule.m_doc, girderElem) Then
                xs = GriderClass.GetGirderXS(girderLineGraphy, girderElem)

                '门洞所在砖墙的厚度'获取顶面底面标高
                ElevationLib.MemoryProperDataClass.GetGirderUDHeight(PubModule.m_doc, girderElem, girderUHeight, girderDHeight)
                ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girderElem, girderHeight, girderWidth, PubModule.m_app)
                fLCoverArea += girderHeight

                fLCoverArea += GetFLHeight(girderElem, colFL)

            ElseIf (scriptName = BaoWenWordContent.JianMoMingCheng_QiangDong) Then 'qiangdong
                '门洞所在砖墙的厚度'获取顶面底面标高
                ElevationLib.MemoryProperDataClass.GetQFUDHeight(PubModule.m_doc, girderElem, girderUHeight, girderDHeight)
                ' For a wall opening, H is whatever GetGriderHeight writes into its third
                ' argument, and girderWidth is zeroed again afterwards.
                Dim thick As Integer = 0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girderElem, fLCoverArea, thick, PubModule.m_app)
                girderWidth = 0

            ElseIf (scriptName = BaoWenWordContent.JianMoMingCheng_Zhu) Then 'zhu

            End If

        End If

        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0
        Else

            calcResult.formula = "L" & CTDbl(len / 1000) &
                "-L1=" & CTDbl(b1Sum / 1000) &
                "-L2=" & CTDbl(b2Sum / 1000) &
                "-L3=" & CTDbl(ggb_Top / 1000) &
                "；H=" & CTDbl(fLCoverArea / 1000) &
                "；XS=" & CTDbl(xs) &
                "-S2=" & CTDbl(startArea / 1000 / 1000)

            ' Example: len 6000, b1Sum 400, b2Sum 0, ggb_Top 0, H 800, xs 1, no stair:
            ' 5600*800/1e6 = 4.48.
            calcResult.result =
                (len - b1Sum - b2Sum - ggb_Top) *
                (fLCoverArea) / 1000 / 1000 * xs - startArea / 1000 / 1000

            ' egLen from CalcLCGriderSublen is read in groups of five, and entry c+1 of each group
            ' is an area to subtract. For example, 120000 appends "0.12；" and removes 0.12.
            If Not egLen Is Nothing AndAlso egLen.Count > 0 Then
                Dim bFormula As String = ""
                Dim bResult As Double = 0
                For c = 1 To egLen.Count Step 5
                    bFormula = bFormula + (CTDbl(egLen(c + 1) / 1000 / 1000) & "；")

                    bResult = bResult + egLen(c + 1) / 1000 / 1000
                Next
                If (Not bFormula Is Nothing) AndAlso bFormula.Length > 0 Then
                    bFormula = "(" + bFormula.Substring(0, bFormula.Length - 1) + ")"
                End If
                calcResult.formula = calcResult.formula + bFormula
                calcResult.result = calcResult.result - bResult
            End If
        End If

        '检测查改
        GetDedectionsCheckContent(Me.curEle, summaryData, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

    '先选择LC多段线，根据LC多段线计算，宽度翻倍 ,规则里有梁，梁考虑覆盖情况，墙只考虑扣除，不考虑覆盖
    Private Sub CalcLcArea1(ByVal girderElem As Element,
                            ByVal girderLineGraphy1 As CadLib.GraphicsBlock,
                            ByVal len As Double,
                            ByVal decorateHeight As Double,
                            ByVal polygonLCArea As Double,
                            ByVal xs As Double,
                            ByVal isRect As Boolean, ByVal arrRule As ArrayList,
                            ByVal stairArea As Double,
                            ByRef calcResult As CalcResult, ByVal countItem As String)


        ' LC polyline routine: a rectangular section uses length times decoration height times xs,
        ' less the covered areas. Otherwise the given polygon area is used directly, less the
        ' stair area.
        Dim startArea As Double = 0
        Dim colPoleK As Collection = Nothing
        Dim colPoleQ As Collection = Nothing
        Dim colPoleKQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colPoleKQG As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colQwall As Collection = Nothing
        Dim colTQ As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim summaryData As New Collection
        If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then

            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Zhu)) Then
                colPoleK = colKPole
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_ZhouLian)) Then
                colPoleQ = colQPole
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_GouZaoZhu)) Then
                colPoleG = colGPole
            End If
            AddTwoCollection(colPoleK, colPoleQ, colPoleKQ)
            AddTwoCollection(colPoleKQ, colPoleG, colPoleKQG)
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_TianChongQiang)) Then
                colTwall = Me.colTwall
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Qiang)) Then
                colQwall = Me.colQwall
            End If
            AddTwoCollection(colTwall, colQwall, colTQ)

            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Liang)) Then
                colGirder = Me.colGirder
            End If
            ''扣减楼梯
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_LouTi)) Then
                startArea = stairArea
            End If
        End If


        Dim girder_Down As Double = 0
        Dim wall_Left As Double = 0
        Dim girder_Top As Double = 0
        ' One call fills all three deduction areas (girder_Down, wall_Left, girder_Top) through
        ' ByRef arguments and adds its details to summaryData.
        CalcPoleWallGirderArea(girderElem, girderLineGraphy1, colPoleKQG, colTQ, colGirder, girder_Down, wall_Left, girder_Top, summaryData)

        '先选择LC多段线，根据LC多段线计算，宽度翻倍
        If isRect Then
            calcResult.formula = "L" & CTDbl(len / 1000) &
                "XH=" & decorateHeight / 1000 &
                "；XS=" & CTDbl(xs) &
                "-S1=" & CTDbl(girder_Down / 1000 / 1000) &
                "-" & CTDbl(wall_Left / 1000 / 1000) &
                "-" & CTDbl(girder_Top / 1000 / 1000) &
                "-S2=" & CTDbl(startArea / 1000 / 1000)

            ' Example: len 5000, decorateHeight 3000, xs 1, deductions totalling 600000, no stair:
            ' 15 - 0.6 = 14.4.
            calcResult.result = (len * decorateHeight / 1000 / 1000 * xs) - ((girder_Down + wall_Left + girder_Top + startArea) / 1000 / 1000)
        Else
            ' polygonLCArea is printed and subtracted without the /1000/1000 applied to every
            ' other area here, while startArea is still scaled.
            calcResult.formula = "S" & CTDbl(polygonLCArea) &
                "-S2=" & CTDbl(startArea / 1000 / 1000)

            calcResult.result = polygonLCArea - startArea / 1000 / 1000
        End If


        '检测查改
        GetDedectionsCheckContent(Me.curEle, summaryData, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub


    '先选择LC多段线，根据LC多段线计算，宽度翻倍 ,规则里有梁，梁考虑覆盖情况，墙只考虑扣除，不考虑覆盖
    Private Sub CalcLcTopArea1(ByVal girderElem As Element,
                            ByVal girderLineGraphy1 As CadLib.GraphicsBlock,
                               ByVal girderAreaGraphy As CadLib.GraphicsBlock,
                            ByVal len As Double,
                            ByVal girderHeight As Double, ByVal girderWidth As Double,
                            ByVal xs As Double,
                            ByVal isRect As Boolean, ByVal arrRule As ArrayList,
                            ByVal stairArea As Double,
                            ByRef calcResult As CalcResult, ByVal countItem As String)


        ' Top-face routine: length times (height + width) times xs, less covered areas and stair
        ' area; a non-rectangular section gives an empty formula and 0.
        Dim startArea As Double = 0
        Dim colPoleK As Collection = Nothing
        Dim colPoleQ As Collection = Nothing
        Dim colPoleKQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colPoleKQG As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colQwall As Collection = Nothing
        Dim colTQ As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim summaryData As New Collection

        If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then

            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Zhu)) Then
                colPoleK = colKPole
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_ZhouLian)) Then
                colPoleQ = colQPole
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_GouZaoZhu)) Then
                colPoleG = colGPole
            End If
            AddTwoCollection(colPoleK, colPoleQ, colPoleKQ)
            AddTwoCollection(colPoleKQ, colPoleG, colPoleKQG)
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_TianChongQiang)) Then
                colTwall = Me.colTwall
            End If
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Qiang)) Then
                colQwall = Me.colQwall
            End If
            AddTwoCollection(colTwall, colQwall, colTQ)

            If (arrRule.Contains(BaoWenWordContent.heceKouChu_Liang)) Then
                colGirder = Me.colGirder
            End If

            ''扣减楼梯
            If (arrRule.Contains(BaoWenWordContent.heceKouChu_LouTi)) Then
                startArea = stairArea
            End If
        End If


        Dim girder_Down As Double = 0
        Dim wall_Left As Double = 0
        Dim girder_Top As Double = 0
        CalcPoleWallGirderArea(girderElem, girderLineGraphy1, colPoleKQG, colTQ, colGirder, girder_Down, wall_Left, girder_Top, summaryData)
        ' The second call uses the overload that takes the area outline and True, with the same
        ' three totals variables. The result uses whatever those hold after both calls.
        CalcPoleWallGirderArea(girderElem, girderAreaGraphy, True, colPoleKQG, colTQ, colGirder, girder_Down, wall_Left, girder_Top, summaryData)

        '先选择LC多段线，根据LC多段线计算，宽度翻倍
        If Not isRect Then
            calcResult.formula = ""
            calcResult.result = 0
        Else
            calcResult.formula = "L" & CTDbl(len / 1000) &
                "X(H" & girderHeight / 1000 &
                "+B" & CTDbl(girderWidth / 1000) &
                ")XSS" & CTDbl(xs) &
                "-S1=" & CTDbl(girder_Down / 1000 / 1000) &
                "-" & CTDbl(wall_Left / 1000 / 1000) &
                "-" & CTDbl(girder_Top / 1000 / 1000) &
                "-S2=" & CTDbl(startArea / 1000 / 1000)

            ' Example: len 6000, height 500, width 250, xs 1, no deductions: 6000*750/1e6 = 4.5.
            calcResult.result = len * (girderHeight + girderWidth) / 1000 / 1000 * xs - ((girder_Down + wall_Left + girder_Top + startArea) / 1000 / 1000)
        End If

        '检测查改
        GetDedectionsCheckContent(Me.curEle, summaryData, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
