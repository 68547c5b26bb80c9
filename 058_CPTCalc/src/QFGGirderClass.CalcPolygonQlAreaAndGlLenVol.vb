' Computes three quantities for the current girder element: a formwork area, a length and a
' volume. Each method matches the selected rule strings (through LanguageHandle lookups) to the
' class's shared element collections and passes those to intersection helpers that return
' deduction amounts. It then writes a readable formula and a numeric result into the ByRef
' CalcResult. All three read state held by the enclosing partial class, such as curEle, the colXxx
' collections and, for the area, isRect, height, width and lenght, so that state must be filled
' before any of them runs. Each method ends by calling GetDedectionsCheckContent with the
' colYDGeometry collection the helpers filled, so the check labels show the same elements that
' were deducted.
Option Strict Off

Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib
Imports ModMain.MainClass
Imports ModMain.MainModule

Partial Public Class QFGGirderClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 计算面积
    ''' </summary>
    ''' <param name="yxSolidRVT"></param>
    ''' <param name="templateArea"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="calcResult"></param>
    Private Sub CalcPolygonQlArea(
                                   ByVal yxSolidRVT As Solid,
                                   ByVal colTemplateFace As Collection,
                                   ByVal dtFaces As Collection,
                                   ByVal templateArea As Double,
                                   ByVal dtArea As Double,
                                   ByVal arrRule As ArrayList,
                                   ByRef calcResult As CalcResult, ByVal countItem As String)

        ' colYDGeometry starts empty and is filled by GetYDIntersectModule with the geometry it
        ' traverses; it is later handed to GetDedectionsCheckContent to build the labels.
        Dim colYDGeometry As New Collection
        Dim sectionYD As New YDInterElem

        '顶面是否有侧面
        Dim isHasSideFace As Boolean = False
        ' parentFaceArea stays 0 unless rule 8980 is selected, so the add-back term in both the
        ' result and the formula is zero otherwise.
        Dim parentFaceArea As Double = 0
        Dim colInterPole1 As Collection = Nothing '与柱子相交的
        Dim colInterPole2 As Collection = Nothing '与柱子相交的
        Dim colInterPole3 As Collection = Nothing '与柱子相交的
        Dim colInterPole4 As Collection = Nothing '与柱子相交的
        Dim colInterBeam1 As Collection = Nothing '与梁相关
        Dim colInterBeam2 As Collection = Nothing
        Dim colInterBeam3 As Collection = Nothing
        Dim colInterBeam4 As Collection = Nothing
        Dim colInterBeam5 As Collection = Nothing
        Dim hasCTLen As Boolean = False '计算有侧面或者底的ct长度
        ' With Nothing or an empty arrRule, no collection is assigned: sectionYD carries no
        ' deduction sets, hasCTLen and isHasSideFace stay False, and ClassifyGirder later receives
        ' Nothing.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '选中规则包含 柱且选择了凸出柱子
            If (arrRule.Contains(LanguageHandle(7570))) Then
                colInterPole1 = colKPole
            End If
            ' 柱减去垛口 
            If (arrRule.Contains(LanguageHandle(7582))) Then
                colInterPole2 = colQPole
            End If
            '加上异形柱
            If (arrRule.Contains(LanguageHandle(31228))) Then
                colInterPole3 = colGPole
            End If
            ' This test and the one above assign the same colGPole, so any of the three rule
            ' strings enables the irregular-column set.
            If (arrRule.Contains(LanguageHandle(14850))) OrElse (arrRule.Contains(LanguageHandle(31250))) Then
                colInterPole3 = colGPole
            End If

            ' Columns are merged in two steps: the protruding and notched sets into colInterPole4,
            ' then that result with the irregular set into sectionYD.colInterPole.
            AddTwoCollection(colInterPole1, colInterPole2, colInterPole4)
            AddTwoCollection(colInterPole4, colInterPole3, sectionYD.colInterPole)

            '规则包含 减去双线墙,把双线墙当作是单面墙
            If (arrRule.Contains(LanguageHandle(4660))) Then
                sectionYD.colInterTWall = colTwall
            End If
            If (arrRule.Contains(LanguageHandle(4710))) Then
                sectionYD.colInterQWall = colQWall
            End If
            '加上梁
            If (arrRule.Contains(LanguageHandle(4702))) Then
                sectionYD.colInterGirder = colGirder
            End If

            '加上圈梁
            If (arrRule.Contains(LanguageHandle(29280))) Then
                colInterBeam1 = colQL
            End If
            If (arrRule.Contains(LanguageHandle(15868))) Then
                colInterBeam2 = colFL
            End If
            ' Beams use the same two-step merge: the 29280 and 15868 sets go into colInterBeam3,
            ' then lintels join to form colInterBeam5, which ClassifyGirder splits later.
            AddTwoCollection(colInterBeam1, colInterBeam2, colInterBeam3)

            '加上过梁
            If (arrRule.Contains(LanguageHandle(15640))) Then
                colInterBeam4 = colGL
            End If
            AddTwoCollection(colInterBeam3, colInterBeam4, colInterBeam5)

            '加上构件砼（不考虑层高）
            If (arrRule.Contains(LanguageHandle(15630))) Then
                sectionYD.colInterCT = colCT
            End If
            '加上构件砼（不考虑层高）
            If (arrRule.Contains(LanguageHandle(4690))) Then
                sectionYD.colInterMCD = colMCD
            End If

            '加上附加实体凹槽
            If (arrRule.Contains(LanguageHandle(5282))) Then
                ' This rule adds no collection; it only turns on the later loop that adds back
                ' template area covered by colMCD solids.
                hasCTLen = True
            End If
            If (arrRule.Contains(LanguageHandle(4678))) Then
                sectionYD.colInterBoard = colBoard
            End If


            ' colYD is assigned whenever arrRule is non-empty, whichever rules are selected.
            sectionYD.colInterYD1 = colYD


            ''减去相交墙
            If (arrRule.Contains(LanguageHandle(8980))) Then
                ' Side faces are passed to GetYDIntersectModule only when this rule is selected,
                ' and then dtArea is added back into the result.
                isHasSideFace = True
                parentFaceArea = dtArea
            End If
        End If

        ' ClassifyGirder splits the merged beam collection into the two QFG sets, whose deduction
        ' comes back as interQFGModule.
        ClassifyGirder(colInterBeam5, sectionYD.colInterQFG1, sectionYD.colInterQFG2)

        ' Returns the per-category deduction areas, which are subtracted as they come, without the
        ' division by 1000 twice that is applied to templateArea and parentFaceArea.
        Dim needModule As YDModuleInfo = GetYDIntersectModule(yxSolidRVT, colTemplateFace, True, Nothing, isHasSideFace, dtFaces, sectionYD, colYDGeometry, countItem)

        Dim decubas As Double = 0
        ' The loop walks colMCD directly rather than sectionYD.colInterMCD, so it runs even when
        ' rule 4690 is not selected; colMCD must not be Nothing when rule 5282 is set, or For Each
        ' throws.
        If hasCTLen Then
            '构件混凝土减掉模板面积
            For Each iCT As Element In colMCD
                Dim mcdpt As XYZ = Nothing
                Dim solidCT = GetMCDSolid(iCT, mcdpt)
                For Each item As Face In colTemplateFace
                    If TypeOf item Is PlanarFace Then
                        ' A planar face counts only when its normal points straight down: a normal
                        ' of (0,0,-1) gives |-1+1| = 0 and qualifies, while a vertical side face
                        ' with Z = 0 gives 1 and is skipped.
                        If Math.Abs(item.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
                            decubas += GetNeedSubArea(item, solidCT, True)
                        End If
                    ElseIf TypeOf item Is CylindricalFace Then
                        Dim xdFace As CylindricalFace = CType(item, CylindricalFace)
                        ' A cylindrical face counts only when its axis is horizontal, that is, its
                        ' dot product with BasisZ is below PRECISION; cylinders with a vertical
                        ' axis are skipped.
                        If Math.Abs(xdFace.Axis.DotProduct(XYZ.BasisZ)) < PRECISION Then
                            decubas += GetNeedSubArea(item, solidCT, True)
                        End If
                    End If
                Next
            Next
        End If

        ' The shortcut applies only to a rectangular FamilyInstance located by a curve, and takes
        ' two sides plus the bottom: height 300, width 200 and lenght 4000 give
        ' (600+200)*4000/1000/1000 = 3.2.
        If isRect AndAlso TypeOf curEle Is FamilyInstance AndAlso curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
            calcResult.formula = LanguageHandle(31178) & CTDbl(height / 1000) & LanguageHandle(31192) & CTDbl(width / 1000) & LanguageHandle(6704) & CTDbl(lenght / 1000)
            calcResult.result = (((Me.height * 2 + Me.width) * Me.lenght) / 1000) / 1000
        Else
            ' Otherwise the base is templateArea divided twice by 1000, so 2,500,000 becomes 2.5.
            calcResult.formula = CTDbl(templateArea / 1000 / 1000)
            calcResult.result = templateArea / 1000 / 1000
        End If


        ' The formula lists the same terms in the same order as the arithmetic in the next
        ' statement, so adding or removing a deduction means changing both.
        calcResult.formula &= LanguageHandle(9008) & CTDbl(parentFaceArea / 1000 / 1000) & LanguageHandle(7742) & CTDbl(needModule.interPoleModule) & LanguageHandle(7834) & CTDbl(needModule.interGirderModule) & LanguageHandle(5534) & CTDbl(needModule.interTWallModule) & LanguageHandle(15920) & CTDbl(needModule.interQWallModule) & LanguageHandle(7860) & CTDbl(needModule.interBoardModule) & LanguageHandle(30970) & CTDbl(needModule.interQFGModule) & LanguageHandle(30988) & CTDbl(needModule.interCTModule) & LanguageHandle(29330) & CTDbl(needModule.interYDModule) & LanguageHandle(13524) & CTDbl(needModule.interMCDModule) & LanguageHandle(28538) & CTDbl(decubas)

        ' Adds parentFaceArea onto the base set above, subtracts the nine module deductions and
        ' adds decubas back.
        calcResult.result += parentFaceArea / 1000 / 1000 - needModule.interPoleModule - needModule.interGirderModule - needModule.interTWallModule - needModule.interQWallModule - needModule.interBoardModule - needModule.interQFGModule - needModule.interCTModule - needModule.interYDModule - needModule.interMCDModule + decubas

        '画图用面
        Dim templateBaseFaces As New FaceArray
        ' Template faces that also appear in dtFaces are left out, so templateBaseFaces holds only
        ' the remaining faces passed to the labelling step.
        For Each dtFace As Face In colTemplateFace
            Dim isBase As Boolean = False
            If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                For Each firstFace As Face In dtFaces
                    If firstFace = dtFace Then
                        isBase = True
                        Exit For
                    End If
                Next
            End If

            If Not isBase Then
                templateBaseFaces.Append(dtFace)
            End If
        Next

        '获取图片
        GetSideFaceCheckContent(isHasSideFace, dtFaces, calcResult)

        '获取标注,包括位置，名称，以及标高（如果有标高的话）
        GetDedectionsCheckContent(templateBaseFaces, colYDGeometry, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub


    ''' <summary>
    ''' 计算长度
    ''' </summary>
    ''' <param name="wallply">墙厚</param>
    ''' <param name="arrRule"></param>
    ''' <param name="calcResult"></param>
    Private Sub CalcGlLen(
                           ByVal wallply As Double,
                           ByVal ply As Double,
                           ByVal listCurve As List(Of Curve),
                           ByVal arrRule As ArrayList,
                           ByRef calcResult As CalcResult, ByVal countItem As String
                                  )

        ' As in the area method, this collection is filled by GetYDSubLen and then used for the
        ' labels.
        Dim colYDGeometry As New Collection
        Dim sectionYD As New YDInterElem

        Dim colInterPole1 As Collection = Nothing '与柱子相交的
        Dim colInterPole2 As Collection = Nothing '与柱子相交的
        Dim colInterPole3 As Collection = Nothing '与柱子相交的
        Dim colInterPole4 As Collection = Nothing '与柱子相交的
        Dim colInterBeam1 As Collection = Nothing '与梁相关
        Dim colInterBeam2 As Collection = Nothing
        Dim colInterBeam3 As Collection = Nothing
        Dim colInterBeam4 As Collection = Nothing
        Dim colInterBeam5 As Collection = Nothing
        ' The rule mapping mirrors CalcPolygonQlArea, except that only 14850 enables irregular
        ' columns, colYD is not added and no side-face or add-back rule is read.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '选中规则包含 柱且选择了凸出柱子
            If (arrRule.Contains(LanguageHandle(7570))) Then
                colInterPole1 = colKPole
            End If
            '规则包含  柱且选择了柱留洞
            If (arrRule.Contains(LanguageHandle(7582))) Then
                colInterPole2 = colQPole
            End If
            '加上异形柱
            If (arrRule.Contains(LanguageHandle(14850))) Then
                colInterPole3 = colGPole
            End If

            AddTwoCollection(colInterPole1, colInterPole2, colInterPole4)
            AddTwoCollection(colInterPole4, colInterPole3, sectionYD.colInterPole)

            '规则包含 减去双线墙,把双线墙当作是单面墙
            If (arrRule.Contains(LanguageHandle(4660))) Then
                sectionYD.colInterTWall = colTwall
            End If
            If (arrRule.Contains(LanguageHandle(4710))) Then
                sectionYD.colInterQWall = colQWall
            End If
            '加上梁
            If (arrRule.Contains(LanguageHandle(4702))) Then
                sectionYD.colInterGirder = colGirder
            End If

            '加上圈梁
            If (arrRule.Contains(LanguageHandle(29280))) Then
                colInterBeam1 = colQL
            End If
            If (arrRule.Contains(LanguageHandle(15868))) Then
                colInterBeam2 = colFL
            End If
            AddTwoCollection(colInterBeam1, colInterBeam2, colInterBeam3)

            '加上过梁
            If (arrRule.Contains(LanguageHandle(15640))) Then
                colInterBeam4 = colGL
            End If
            AddTwoCollection(colInterBeam3, colInterBeam4, colInterBeam5)

            If (arrRule.Contains(LanguageHandle(15630))) Then
            End If
            '加上构件砼（不考虑层高）
            If (arrRule.Contains(LanguageHandle(4690))) Then
                sectionYD.colInterMCD = colMCD
            End If

            If (arrRule.Contains(LanguageHandle(4678))) Then
                sectionYD.colInterBoard = colBoard
            End If
        End If

        ' Splits the merged ring-beam and lintel set into the two QFG sets, which are deducted as
        ' interQFGLen.
        ClassifyGirder(colInterBeam5, sectionYD.colInterQFG1, sectionYD.colInterQFG2)

        '长度模数
        Dim templateLen = listCurve.Sum(Function(crv) crv.Length)

        ' GetYDSubLen returns per-category lengths that are subtracted from templateLen in the
        ' same units, with no conversion.
        Dim needModule As YDLenInfo = GetYDSubLen(curEle, listCurve, sectionYD, colYDGeometry, True)
        ' When ply exceeds wallply, the colMCD length deduction is dropped: for example, ply 250
        ' against wallply 200 keeps the length that colMCD would otherwise remove.
        If ply > wallply Then
            needModule.interMCDLen = 0
        End If

        ' Walls appear here as one interWallLen term rather than separate TWall and QWall terms;
        ' the formula and the next statement must list the same terms.
        calcResult.formula = CTDbl(templateLen) & LanguageHandle(7742) & CTDbl(needModule.interPoleLen) & LanguageHandle(7834) & CTDbl(needModule.interGirderLen) & LanguageHandle(9662) & CTDbl(needModule.interWallLen) & LanguageHandle(7860) & CTDbl(needModule.interBoardLen) & LanguageHandle(30970) & CTDbl(needModule.interQFGLen) & LanguageHandle(30988) & CTDbl(needModule.interCTLen) & LanguageHandle(29330) & CTDbl(needModule.interYDLen) & LanguageHandle(13524) & CTDbl(needModule.interMCDLen)
        ' With a 4500 total, a 400 column deduction, a 200 girder deduction and the rest zero, the
        ' result is 3900.
        calcResult.result = templateLen - needModule.interPoleLen - needModule.interGirderLen - needModule.interWallLen - needModule.interBoardLen - needModule.interQFGLen - needModule.interCTLen - needModule.interYDLen - needModule.interMCDLen


        '获取标注,包括位置，名称，以及标高（如果有标高的话）
        GetDedectionsCheckContent(curEle, colYDGeometry, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub


    ''' <summary>
    ''' 计算体积
    ''' </summary>
    ''' <param name="length"></param>
    ''' <param name="height"></param>
    ''' <param name="width"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="calcResult"></param>
    ''' <returns></returns>
    Private Function CalcGlVol(ByVal length As Double, ByVal width As Double,
                                ByVal height As Double, ByVal arrRule As ArrayList,
                                ByRef calcResult As CalcResult, ByVal countItem As String) As Double

        Dim interCrossGirderVol As Double = 0
        Dim subEndGirderVol As Double = 0 '端部梁体积
        Dim subEndTWallVol As Double = 0 '端部剪力墙体积
        Dim subSumLen As Double = 0
        Dim colTopFace As Double() = Nothing
        Dim ColBottomFace As Double() = Nothing
        Dim colInterQFGGirder0 As Collection = Nothing
        Dim colInterQFGGirder1 As Collection = Nothing
        Dim colInterQFGGirder2 As Collection = Nothing
        Dim colInterPole1 As Collection = Nothing '与柱子相交的
        Dim colInterPole2 As Collection = Nothing '与柱子相交的
        Dim colInterPole3 As Collection = Nothing '与柱子相交的
        Dim colInterPole4 As Collection = Nothing
        Dim colInterPole5 As Collection = Nothing
        Dim colInterWall1 As Collection = Nothing '与墙相交的
        Dim colInterWall2 As Collection = Nothing
        Dim colInterWall3 As Collection = Nothing '与墙相交的
        Dim colInterBeam1 As Collection = Nothing '与梁相关
        Dim colInterBeam2 As Collection = Nothing
        Dim colInterBeam3 As Collection = Nothing
        Dim colInterBeam4 As Collection = Nothing
        Dim colInterBeam5 As Collection = Nothing
        Dim colInterBeam6 As Collection = Nothing
        Dim colInterBeam7 As Collection = Nothing
        Dim colInterBoard2 As Collection = Nothing '与板相邻的
        Dim colInterMCD1 As Collection = Nothing

        Dim colYDGeometry As New Collection '记录遍历的构件
        ' Unlike the other two methods, the rules here fill separate local collections instead of
        ' a YDInterElem, and each collection goes to its own volume helper below.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then

            '选中规则包含 柱且选择了凸出柱子
            If (arrRule.Contains(LanguageHandle(7570))) Then
                colInterPole1 = colKPole
            End If
            ''选中规则包含 柱且选择了柱留洞
            If (arrRule.Contains(LanguageHandle(7582))) Then
                colInterPole2 = colQPole
            End If
            '加上异形柱
            If (arrRule.Contains(LanguageHandle(14850))) Then
                colInterPole3 = colGPole
            End If
            AddTwoCollection(colInterPole1, colInterPole2, colInterPole4)
            AddTwoCollection(colInterPole4, colInterPole3, colInterPole5)

            '选中规则包含 内实外虚，并且选中了相交墙
            If (arrRule.Contains(LanguageHandle(4660))) Then
                colInterWall1 = colTwall
            End If
            '加上单线墙
            '如果最后是以双线墙为主，则单线墙需要剔除双线墙的截面包围
            If (arrRule.Contains(LanguageHandle(4710))) Then
                colInterWall2 = colQWall
            End If
            AddTwoCollection(colInterWall1, colInterWall2, colInterWall3)

            '加上梁
            If (arrRule.Contains(LanguageHandle(4702))) Then
                ' Girders are first filtered by FilterIntersectElement2 against curEle, unlike the
                ' raw colGirder used by the area and length methods.
                colInterBeam1 = FilterIntersectElement2(curEle, colGirder)
            End If

            '加上圈梁
            If (arrRule.Contains(LanguageHandle(29280))) Then
                colInterBeam2 = colQL
            End If
            If (arrRule.Contains(LanguageHandle(15868))) Then
                colInterBeam3 = colFL
            End If
            AddTwoCollection(colInterBeam2, colInterBeam3, colInterBeam4)
            '加上过梁
            If (arrRule.Contains(LanguageHandle(15640))) Then
                colInterBeam5 = colGL
            End If

            AddTwoCollection(colInterBeam4, colInterBeam5, colInterBeam6)

            ' colInterBeam7 combines the ring-beam set with colGL itself, so lintels enter the
            ' classification below whether or not rule 15640 is selected.
            AddTwoCollection(colInterBeam2, colGL, colInterBeam7)

            If (arrRule.Contains(LanguageHandle(15630))) Then
            End If

            If (arrRule.Contains(LanguageHandle(4690))) Then
                colInterMCD1 = colMCD
            End If
            If (arrRule.Contains(LanguageHandle(4678))) Then
                colInterBoard2 = colBoard
            End If
        End If


        Dim finalPoleCol As Collection = Nothing '最后枚举用的
        Dim colInterWall4 As Collection = Nothing '与墙相交的
        Dim colInterWall2Pre As Collection = Nothing '与墙相交的
        Dim decubas As Double = 0

        ' GetPoleVol returns the column volume to subtract and fills finalPoleCol, which the next
        ' two calls use, so it must run first.
        Dim subpoleVol As Double = GetPoleVol(colInterPole5, finalPoleCol, colYDGeometry, True)
        ' The return value is treated as a volume and divided by 1000 three times below; this call
        ' also fills colInterWall4.
        Dim iswallHasSubv As Double = GetTwallLength(colInterWall1, finalPoleCol, colInterWall4, colYDGeometry)
        ' Columns and walls together form colInterWall2Pre, the set GetCrossGirderVolume receives
        ' for its wall argument.
        AddTwoCollection(finalPoleCol, colInterWall4, colInterWall2Pre)

        Dim halfGird As Double = 0
        '交叉梁
        ClassifyGirder(colInterBeam7, colInterQFGGirder0, colInterQFGGirder1, colInterQFGGirder2)
        ' decubas is reset just before it is passed to GetCrossGirderVolume, which fills it along
        ' with colTopFace, ColBottomFace, subSumLen, halfGird and interOtherVol.
        decubas = 0
        Dim interOtherVol As Double = 0
        ' interCrossGirderVol is subtracted without conversion, whereas decubas, subSumLen and
        ' halfGird are divided by 1000 three times.
        interCrossGirderVol = GetCrossGirderVolume(curEle, colInterBeam1, colInterBoard2, colInterMCD1, Nothing, Nothing, colInterQFGGirder2, Nothing, colInterWall2Pre, colTopFace, ColBottomFace, decubas, subSumLen, halfGird, interOtherVol, colYDGeometry)
        ' FilterFormula receives the top and bottom face arrays that GetCrossGirderVolume
        ' produced, so it must run after it.
        FilterFormula(colTopFace, ColBottomFace)

        subEndGirderVol = 0
        subEndTWallVol = 0
        ' Despite their names, subEndGirderVol and subEndTWallVol are used as lengths: the formula
        ' shows them divided by 1000 once, and the result subtracts them from length before
        ' multiplying by the section.
        SubEndGirder(curEle, colInterQFGGirder0, colInterQFGGirder1, colInterPole5, colInterBeam1, subEndGirderVol, subEndTWallVol, colYDGeometry)

        ' The formula shows length and the end deductions in metres, in the same order the result
        ' below applies them.
        calcResult.formula = LanguageHandle(31270) & CTDbl(length / 1000) & LanguageHandle(5548) & CTDbl(subEndGirderVol / 1000) & LanguageHandle(14254) & CTDbl(subEndTWallVol / 1000)
        calcResult.formula &= LanguageHandle(31420) & CTDbl(width / 1000) & LanguageHandle(13406) & CTDbl(height / 1000)
        calcResult.formula &= LanguageHandle(31324) & CTDbl(subpoleVol / 1000 / 1000 / 1000) & LanguageHandle(5548) & CTDbl(interCrossGirderVol)

        calcResult.formula &= LanguageHandle(31440) & CTDbl(subSumLen / 1000 / 1000 / 1000) & LanguageHandle(31056) & CTDbl(decubas / 1000 / 1000 / 1000) & LanguageHandle(31460) & CTDbl(iswallHasSubv / 1000 / 1000 / 1000) & LanguageHandle(13524) & CTDbl(halfGird / 1000 / 1000 / 1000)

        ' With width 200, height 300, length 4000, an end deduction of 250 and nothing else, this
        ' gives 0.2*0.3*3.75 = 0.225; every other term except interCrossGirderVol is divided by
        ' 1000 three times.
        calcResult.result = (width / 1000 * height / 1000 * (length - subEndGirderVol - subEndTWallVol) / 1000 _
                        - subpoleVol / 1000 / 1000 / 1000 _
            - interCrossGirderVol _
            - decubas / 1000 / 1000 / 1000 _
            - subSumLen / 1000 / 1000 / 1000 _
            - iswallHasSubv / 1000 / 1000 / 1000 _
            - halfGird / 1000 / 1000 / 1000)


        ' The result is copied into a local before GetDedectionsCheckContent runs, and that copy
        ' is what the function returns.
        Dim TotalGJ = calcResult.result
        GetDedectionsCheckContent(curEle, colYDGeometry, MemoryProperDataClass.CurType, countItem, calcResult)
        Return TotalGJ
    End Function

End Class
