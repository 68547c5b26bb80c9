' Three decoration quantity calculators of the partial DecorateClass, each filling a CalcResult
' with a readable formula string and a numeric result. Each one reads keyword rules from arrRule
' to decide which deductions apply, and draws on element collections and the current element held
' by the class, such as curEle, colWMQJ, colPole and the pole, wall, girder and board lists.
' CalcWnFSArea and CalcDlzmArea collect overlapping parts through geometry helpers and then pass
' the deduction records to GetDedectionsCheckContent. Lengths are divided by 1000 per dimension,
' so areas are divided by 1000 twice and volumes three times.
Option Explicit On
Imports Autodesk.Revit.DB
Imports System.Collections.ObjectModel
Imports System.Data.SQLite
Imports CptLib
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Builds the area result from the flat value groups that GetWMQJParam returns, then adds the
    ''' difference for each value pair in colJPer. The area and hole arguments are not read here;
    ''' the result comes only from the collections that GetWMQJParam fills.
    ''' </summary>
    Private Sub CalcWnFSArea(ByVal area As Double, ByVal xs As Double, ByVal formuArea As String, arrRule As ArrayList, ByVal holeArea As Double,
                        ByVal holeFormula As String, DedMcmPRECISION As Double, ByRef calcResult As CalcResult, ByVal countItem As String,
                        ByVal fsHeight As Double, ByVal FSHeightCondition As Double)
        Dim tmpStr As String = String.Empty
        Dim colJHeight As Collection = Nothing
        Dim colJPer As Collection = Nothing
        Dim bIsJHeight As Boolean = False
        Dim bIsJPer As Boolean = False
        Dim bIsGP As Boolean = False
        Dim colDedction As New Collection
        Dim colSideFace As New Collection

        ' Each flag is set only when its exact keyword string is present in arrRule, and the flags
        ' control which overlaps GetWMQJParam collects.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("铁件安装") Then
                bIsJHeight = True

            End If
            If arrRule.Contains("铁件周长") Then
                bIsJPer = True
            End If
            If arrRule.Contains("不扣除过梁断面") Then
                bIsGP = True
            End If
        End If
        '外墙切脚相关参数
        GetWMQJParam(colWMQJ, colPole, bIsJHeight, bIsGP, bIsJPer, DedMcmPRECISION, CurGraphy, colJHeight, colJPer, curEle, colDedction, colSideFace, False,
        fsHeight, FSHeightCondition)

        ' The opening parenthesis is balanced by the extra closing parenthesis that each appended
        ' term carries after its tmpCalcStr part.
        calcResult.formula = "("
        ' When every group shares the same height, slots 0, 2, 3, 4 and 6 are summed and the
        ' string slots are joined across groups, giving one formula term. Slot 1 is overwritten on
        ' each pass, so the last group's height is the one used.
        If IsAllJqHeightsEquals(colJHeight) Then
            Dim tmpDKFSArea As Double = 0
            Dim tmpJQWallHeight As Double = 0
            Dim tmpDXArea As Double = 0
            Dim tmpWMQJArea As Double = 0
            Dim tmpFSHeigt As Double = 0
            Dim tmpStrJQHeight As String = ""
            Dim tmpNJqHeight As Double = 0
            Dim tmpCalcStr As String = ""
            If Not colJHeight Is Nothing And colJHeight.Count > 0 Then
                For i As Integer = 1 To colJHeight.Count Step 8
                    tmpDKFSArea += colJHeight(i)
                    tmpJQWallHeight = colJHeight(i + 1)
                    tmpDXArea += colJHeight(i + 2)
                    tmpWMQJArea += colJHeight(i + 3)
                    tmpFSHeigt += colJHeight(i + 4)
                    tmpStrJQHeight += colJHeight(i + 5)
                    tmpNJqHeight += colJHeight(i + 6)
                    tmpCalcStr += colJHeight(i + 7)
                Next
            End If
            If tmpStrJQHeight.Length > 0 Then
                tmpStrJQHeight = tmpStrJQHeight.Substring(0, tmpStrJQHeight.Length)
            End If
            ' The two branches differ only in how the formula shows the sign of slot 2. A negative
            ' total appears as "-" with its absolute value, and the numeric result is the same
            ' either way.
            If tmpDXArea > 0 Then
                calcResult.formula &= "(" & CTDbl(tmpDKFSArea / 1000) & "+" & CTDbl(tmpDXArea / 1000) & "-" & CTDbl(tmpFSHeigt / 1000) & ")*" & CTDbl(tmpJQWallHeight / 1000) & "*" & CTDbl(xs) &
                    "+" & tmpCalcStr & ")" & tmpStrJQHeight
            Else
                calcResult.formula &= "(" & CTDbl(tmpDKFSArea / 1000) & "-" & CTDbl(Math.Abs(tmpDXArea / 1000)) & "-" & CTDbl(tmpFSHeigt / 1000) & ")*" & CTDbl(tmpJQWallHeight / 1000) & "*" & CTDbl(xs) &
                    "+" & tmpCalcStr & ")" & tmpStrJQHeight
            End If
            ' Worked example with slot 0 = 3000, slot 2 = 200, slot 4 = 500, slot 1 = 1200 and xs
            ' = 1: (3000+200-500)*1200/1e6 = 3.24. Slot 6/1e6 is then added and slot 3/1e6
            ' subtracted.
            calcResult.result += (tmpDKFSArea + tmpDXArea - tmpFSHeigt) * tmpJQWallHeight * xs / 1000 / 1000 + tmpNJqHeight / 1000 / 1000 - tmpWMQJArea / 1000 / 1000
        Else
            Dim tmpStrJQHeight As String = ""
            Dim tmpCalcStr As String = ""
            ' When the heights differ, each group of eight gets its own formula term and adds its
            ' own share to the result.
            For i As Integer = 1 To colJHeight.Count Step 8
                tmpStrJQHeight = colJHeight(i + 5)
                tmpCalcStr = colJHeight(i + 7)
                If colJHeight(i + 2) > 0 Then
                    ' The numeric slots pass through CInt here, which rounds them to whole numbers
                    ' before they are scaled, while slot 4 keeps its fraction through CDbl.
                    calcResult.formula &= "(" & CTDbl(CInt(colJHeight(i)) / 1000) & "+" & CTDbl(CInt(colJHeight(i + 2)) / 1000) &
                        "-" & CTDbl(CDbl(colJHeight(i + 4)) / 1000) & ")*" & CTDbl(CInt(colJHeight(i + 1)) / 1000) & "*" & CTDbl(xs) &
                        "+" & tmpCalcStr & ")" & tmpStrJQHeight

                Else
                    calcResult.formula &= "(" & CTDbl(CInt(colJHeight(i)) / 1000) & "-" & CTDbl(Math.Abs(CInt(colJHeight(i + 2)) / 1000)) &
                        "-" & CTDbl(CDbl(colJHeight(i + 4)) / 1000) & ")*" & CTDbl(CInt(colJHeight(i + 1)) / 1000) & "*" & CTDbl(xs) &
                        "+" & tmpCalcStr & ")" & tmpStrJQHeight
                End If
                calcResult.result += (CInt(colJHeight(i)) + CInt(colJHeight(i + 2)) - CDbl(colJHeight(i + 4))) * CInt(colJHeight(i + 1)) / 1000 / 1000 * xs + CDbl(colJHeight(i + 6) / 1000 / 1000) - CDbl(colJHeight(i + 3) / 1000 / 1000)
            Next
        End If
        ' Each pair is only counted when its first value reaches PRECISION. The pair adds its
        ' first value minus its second, each divided by 1e6.
        If colJPer.Count > 0 Then
            For i As Integer = 1 To colJPer.Count Step 2
                If Not colJPer(i) < PRECISION Then
                    calcResult.formula &= "+" & "(铁件云测线长度" & Me.CTDbl(colJPer(i) / 1000 / 1000) & "-铁件云测线长度" & Me.CTDbl(colJPer(i + 1) / 1000 / 1000) & ")"
                    calcResult.result += (colJPer(i) / 1000 / 1000) - (colJPer(i + 1) / 1000 / 1000)
                End If
            Next
        End If
        ' Deduction and side-face records are written into calcResult only after its formula and
        ' result are complete.
        GetDedectionsCheckContent(curEle, colDedction, MemoryProperDataClass.CurType, countItem, calcResult)
        GetSideFaceCheckContent(colSideFace, calcResult)
    End Sub

    ''' <summary>
    ''' Computes a layer volume as (area minus optional hole area) times thickness ply and factor
    ''' xs. Hole values are only used when arrRule contains the hole-unfolding keyword.
    ''' </summary>
    Private Sub CalcWmGeReVol(ByVal ply As Double, ByVal area As Double, ByVal xs As Double, formulaArea As String, arrRule As ArrayList,
                            ByVal holeArea As Double, ByVal holeFormula As String, ByRef calcResult As CalcResult)
        Dim tmpHoleArea As Double = 0
        Dim tmpHoleFormula As String = String.Empty
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("洞口展开面积") Then
                tmpHoleArea = holeArea
                tmpHoleFormula = holeFormula
            End If
        End If
        ' When xs is within 1e-5 of 1, the formula text leaves out the "*xs" factor, but the
        ' numeric result below still multiplies by xs.
        If Math.Abs(xs - 1) < 0.00001 Then
            ' holeFormula is appended straight after formulaArea with no operator added, so any
            ' sign it needs must already be inside the string.
            calcResult.formula = "(" & formulaArea & tmpHoleFormula & ")*" & Me.CTDbl(ply / 1000)
        Else
            calcResult.formula = "(" & formulaArea & tmpHoleFormula & ")*" & Me.CTDbl(ply / 1000) & "*" & Me.CTDbl(xs)
        End If

        ' Worked example with area 2,000,000, hole 500,000, xs 1 and ply 20: (2 - 0.5)*1*20/1000 =
        ' 0.03.
        calcResult.result = (((area / 1000 / 1000) - (tmpHoleArea / 1000 / 1000)) * xs * ply) / 1000

    End Sub

    ''' <summary>
    ''' Computes the decoration area of a pole face as length times height minus the overlaps with
    ''' girders, T and Q walls, sills, parapet boards, decorative boards and the zq and tjx bands.
    ''' It takes one of two paths. The sub-area path through GetDLZMSubArea is used for
    ''' non-rectangular faces or when intersecting curtain elements exist; otherwise it uses the
    ''' helper-based overlap areas.
    ''' </summary>
    Private Sub CalcDlzmArea(ByVal decoPole As Element, ByVal decSolid As Solid, ByVal face As Face, ByVal len As Double,
                             ByVal decorateHeight As Double, polygonDLZMArea As Double, isRect As Boolean, arrRule As ArrayList,
                              ByVal zqHeight As Double, ByVal tjxHeight As Double, ByRef calcResult As CalcResult, ByVal countItem As String)

        Dim zqArea As Double = 0
        Dim tjxArea As Double = 0
        Dim plateArea As Double = 0
        Dim girDerArea As Double = 0
        Dim colInterExtWall As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim tWallArea As Double = 0
        Dim flArea As Double = 0
        Dim lbArea As Double = 0
        Dim qwallArea As Double = 0
        Dim tmpColKPole As Collection = Nothing
        Dim tmpColQPole As Collection = Nothing
        Dim colInterKQPole As Collection = Nothing
        Dim tmpColGPole As Collection = Nothing
        Dim colInterPole As Collection = Nothing
        Dim tmpColTwall As Collection = Nothing
        Dim tmpColQwall As Collection = Nothing
        Dim colInterQwall As Collection = Nothing
        Dim tmpColFloor As Collection = Nothing
        Dim tmpColLB As Collection = Nothing
        Dim bIsFLForBoard As Boolean = False
        Dim bIsLBForBoard As Boolean = False
        Dim tmpColGirder As Collection = Nothing
        Dim tmpColFL As Collection = Nothing
        Dim dedectionLst As New Collection
        ' A non-rectangular face always takes the sub-area path. The curtain rule below can also
        ' switch a rectangular face onto that path.
        Dim bIsPart As Boolean = Not isRect
        Dim zqTWallArea As Double
        Dim zqBfWallArea As Double
        Dim zqLbHeight As Double
        Dim zqFlHeight As Double
        Dim zqFlHeightForBoard As Double
        Dim tjxTWallArea As Double
        Dim tjxBfWallArea As Double
        Dim tjxLbHeight As Double
        Dim tjxFlHeight As Double
        Dim tjxFlHeightForBoard As Double

        '*******根据组成规则分类柱截面
        Dim decInterElems As New decInterElem
        ' Each rule keyword enables one class-level collection, both for the overlap helpers
        ' (tmpCol variables) and for the sub-area path (decInterElems). Collections whose keyword
        ' is absent stay Nothing.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("KT柱") Then
                tmpColKPole = colKPole
            End If
            If arrRule.Contains("QT柱") Then
                tmpColQPole = colQPole
            End If
            If arrRule.Contains("格栅柱") Then
                tmpColGPole = colGPole
            End If

            ' The enabled KT, QT and grid pole collections are merged in two steps into
            ' colInterPole, which decInterElems carries.
            Call AddTwoCollection(tmpColKPole, tmpColQPole, colInterKQPole)
            Call AddTwoCollection(colInterKQPole, tmpColGPole, colInterPole)
            decInterElems.ColInterPole = colInterPole

            If arrRule.Contains("T墙") Then
                tmpColTwall = colTwall
                decInterElems.ColInterTWall = colTwall
            End If

            If arrRule.Contains("Q墙") Then
                tmpColQwall = colQwall
                decInterElems.ColInterQWall = colQwall
            End If
            Call AddTwoCollection(tmpColTwall, tmpColQwall, colInterQwall)

            If arrRule.Contains("栏板") Then
                tmpColLB = colLB
                decInterElems.ColInterLB = colLB
            End If
            If arrRule.Contains("扣除与反槛重叠部分") Then
                bIsFLForBoard = True
            End If

            If arrRule.Contains("过梁") Then
                tmpColGirder = colGirder
                decInterElems.ColInterGirder = colGirder
            End If
            If arrRule.Contains("反槛") Then
                tmpColFL = colFL
                decInterElems.ColInterFl = colFL
            End If
            If arrRule.Contains("不扣再与栏板重叠部分") Then
                bIsLBForBoard = True
            End If
            If arrRule.Contains("装饰板") Then
                tmpColFloor = colFloor
                decInterElems.ColInterBoard = colFloor
            End If
            If arrRule.Contains("幛幕") Then
                ' Only curtain elements that FilterIntersectElement finds intersecting curEle are
                ' kept. A non-empty result forces the sub-area path.
                decInterElems.colInterZm = FilterIntersectElement(curEle, colZM, True)
                If Not decInterElems.colInterZm Is Nothing AndAlso decInterElems.colInterZm.Count > 0 Then
                    bIsPart = True
                End If
            End If
        End If

        ' Computes the band area for the zqHeight band as len*zqHeight minus the wall, sill,
        ' parapet and board-sill overlaps that the helper returns for that height.
        If bIsFLForBoard Then
            zqTWallArea = 0
            zqBfWallArea = 0
            zqLbHeight = 0
            zqFlHeight = 0
            zqFlHeightForBoard = 0
            Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0, tmpColGirder, tmpColTwall, tmpColFL, tmpColLB, tmpColQwall, False, True,
                                                       zqHeight, Nothing, Nothing,
                                                       zqFlHeightForBoard, zqTWallArea, zqBfWallArea, zqLbHeight, zqFlHeight, dedectionLst)
            zqArea = len * zqHeight - zqTWallArea - zqBfWallArea - zqLbHeight - zqFlHeight - zqFlHeightForBoard
        End If

        ' Computes the band for tjxHeight the same way, using its own set of output variables.
        If bIsLBForBoard Then
            tjxTWallArea = 0
            tjxBfWallArea = 0
            tjxLbHeight = 0
            tjxFlHeight = 0
            tjxFlHeightForBoard = 0
            Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0, tmpColGirder, tmpColTwall, tmpColFL, tmpColLB, tmpColQwall, False, True,
                                                       tjxHeight, Nothing, Nothing,
                                                       tjxFlHeightForBoard, tjxTWallArea, tjxBfWallArea, tjxLbHeight, tjxFlHeight, dedectionLst)
            tjxArea = len * tjxHeight - tjxTWallArea - tjxBfWallArea - tjxLbHeight - tjxFlHeight - tjxFlHeightForBoard
        End If

        ' The colInterTWall produced by this call is passed into the girder and board call. That
        ' call yields colInterExtWall, which the third call uses, so the three calls must stay in
        ' this order.
        Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0, tmpColGirder, tmpColTwall, Nothing, Nothing, Nothing, False, False, 0,
                                                   Nothing, colInterTWall, 0, 0, 0, 0, 0, dedectionLst)

        Call GetPoleDecorateModuleOverGirderAndBoardArea(curEle, decoPole, Nothing, 0, tmpColFloor, tmpColGirder, False, False, 0,
                                                           colInterTWall, colInterExtWall, plateArea, girDerArea, dedectionLst)
        '扣除与墙脚重叠部分
        Call GetPoleDecorateModuleOverWallLBQLArea(curEle, decoPole, Nothing, 0, tmpColGirder, tmpColTwall, tmpColFL, tmpColLB, tmpColQwall, False, False,
                                                   0, colInterExtWall, Nothing, 0, tWallArea, flArea, lbArea, qwallArea, dedectionLst)

        ' Worked example: with zqArea 3,000,000 and tjxArea 1,000,000, zqArea becomes 2,000,000,
        ' and deducting both gives back the original 3,000,000. If tjxArea is 4,000,000, zqArea
        ' becomes 0.
        If zqArea < 0 Then
            zqArea = 0
        End If
        If zqArea - tjxArea > 0 Then
            zqArea -= tjxArea
        Else
            zqArea = 0
        End If

        If bIsPart Then
            '初始化扣减统计信息
            dedectionLst = New Collection
            Dim decInter As decSubAreaInfo = GetDLZMSubArea(curEle, decSolid, face, decInterElems, dedectionLst, countItem)
            If Not isRect Then
                ' polygonDLZMArea is used without dividing by 1e6, so it is expected to already be
                ' in result units, while the rectangular base is scaled from len and
                ' decorateHeight.
                calcResult.formula = "多边形幛幕面积" & Me.CTDbl(polygonDLZMArea)
                calcResult.result = polygonDLZMArea

            Else
                calcResult.formula = "(" & Me.CTDbl(len / 1000) & "*" & Me.CTDbl(decorateHeight / 1000)
                calcResult.result = (len * decorateHeight) / 1000 / 1000
            End If
            calcResult.formula &= "-幛幕高度" & CTDbl(decInter.InterZmArea) & "-过梁" & CTDbl(decInter.InterGirderArea) & "-T墙" & CTDbl(decInter.InterTWallArea) &
            "-反槛" & CTDbl(decInter.InterFlArea) & "-栏板" & CTDbl(decInter.InterLBArea) & "-Q墙" & CTDbl(decInter.InterQWallArea) &
            "-扣除与再挂装饰板以上部分" & CTDbl(zqArea / 1000 / 1000) & "-扣除与再挂装饰板以下部分" & CTDbl(tjxArea / 1000 / 1000) & "-装饰板" & CTDbl(decInter.InterBoardArea)

            ' The decInter areas are subtracted unscaled, while zqArea and tjxArea are divided by
            ' 1e6. The sub-area results are therefore already in result units.
            calcResult.result -= (zqArea / 1000 / 1000 + tjxArea / 1000 / 1000 + decInter.InterZmArea + decInter.InterGirderArea +
            decInter.InterBoardArea + decInter.InterTWallArea + decInter.InterFlArea + decInter.InterLBArea + decInter.InterQWallArea)

        Else
            calcResult.formula = "(" & Me.CTDbl(len / 1000) & "*" & Me.CTDbl(decorateHeight / 1000) &
            "-过梁" & Me.CTDbl(girDerArea / 1000 / 1000) & "-T墙" & Me.CTDbl(tWallArea / 1000 / 1000) & "-反槛" & Me.CTDbl(flArea / 1000 / 1000) &
            "-栏板" & Me.CTDbl(lbArea / 1000 / 1000) & "-Q墙" & Me.CTDbl(qwallArea / 1000 / 1000) & "-扣除与再挂装饰板以上部分" & Me.CTDbl(zqArea / 1000 / 1000) &
            "-扣除与再挂装饰板以下部分" & Me.CTDbl(tjxArea / 1000 / 1000) & "-装饰板" & Me.CTDbl(plateArea / 1000 / 1000)

            ' On the rectangular path, every overlap comes from the helper calls and is scaled by
            ' 1e6 to match the len*decorateHeight base.
            calcResult.result = ((len * decorateHeight) / 1000 / 1000) - (zqArea / 1000 / 1000) - (tjxArea / 1000 / 1000) - (girDerArea / 1000 / 1000) - (plateArea / 1000 / 1000) - (tWallArea / 1000 / 1000) - (flArea / 1000 / 1000) - (lbArea / 1000 / 1000) - (qwallArea / 1000 / 1000)

        End If

        ' dedectionLst holds either the helper records or, on the sub-area path, only the
        ' GetDLZMSubArea records, and these are written into calcResult last.
        GetDedectionsCheckContent(curEle, dedectionLst, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
