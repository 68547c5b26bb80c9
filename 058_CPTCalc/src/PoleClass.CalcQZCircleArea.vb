' Computes the side-surface area of a round column for quantity takeoff and builds a readable
' formula string, subtracting the areas where other model elements overlap the column.
' CalcQZCircleArea first reads the rule list (arrRule) to decide which class-level element
' collections count as deductions and collects them in a PoleAreaInterElem holder. It then picks
' one of two paths: GetPoleSubArea for columns with openings or generic models, or the pair
' GetPoleModuleOverWallPoleArea and GetPoleModuleOverGirderAndBoardArea otherwise. CalcQZCircleJSJ
' works out a base area from the perimeter and a board-reduced height. Both methods read the
' shared fields curEle and height and finish by passing zmInterInfo to GetDedectionsCheckContent.
Imports System.Math
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI.Selection
Imports CptLib
Imports CadLib
Imports GraphicsMathLib
Imports RevitGeometryLib


Partial Public Class PoleClass
    Inherits BaseGraphy

    '中梁，顶梁，立柱，边柱，角柱，构造柱，圈粱，挑梁，挑檐，斜粱，压顶，压沿板，扶壁柱，遮阳板，扶壁柱脚


    ''临界阳

    ''' <summary>
    ''' 圆形柱墙面积计算
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="cursolid"></param>
    ''' <param name="radius"></param>
    ''' <param name="zcHeight">柱底标高</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcQZCircleArea(ByVal elem As Element, ByVal cursolid As Autodesk.Revit.DB.Solid, ByVal curFaceArr As FaceArray, _
                                ByVal radius As Double, ByVal zcHeight As Double, _
                                ByVal arrRule As ArrayList, _
                                ByVal mbGirderCondition As Double, ByVal colLJYParam As Microsoft.VisualBasic.Collection, _
                                ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)

        ' Holder for every deduction collection chosen below; it is handed whole to
        ' GetPoleSubArea, or field by field to the overlap helpers in the other branch.
        Dim tmpPoleAreaInterElem As New PoleAreaInterElem

        ' These stay Nothing unless their rule is present, so AddTwoCollection below can receive
        ' Nothing for either input.
        Dim colTmpKPole As Microsoft.VisualBasic.Collection
        Dim colTmpQPole As Microsoft.VisualBasic.Collection
        Dim colTmpGPole As Microsoft.VisualBasic.Collection

        ' Set to True when any opening-like collection (the filtered ones, or the YTB, KTB and LT
        ' collections) turns out non-empty; this switches the method to the GetPoleSubArea path.
        Dim isExistOpening = False
        ' ListOverObjClass, colLJYInfo and colOverLJY start as Nothing and are passed through to
        ' the overlap helpers; colLJYInfo is filled at the girder step and colOverLJY only under
        ' the LJY rule.
        Dim ListOverObjClass As List(Of OverObjClass) = Nothing
        Dim colLJYInfo As Microsoft.VisualBasic.Collection = Nothing
        Dim colOverLJY As Microsoft.VisualBasic.Collection = Nothing

        '楼板 圈梁 构造柱 女儿墙 散水四有区域的各个扣减量
        Dim fBoardInter As Double = 0
        ' ByRef outputs of GetPoleModuleOverGirderAndBoardArea, in mm²; they are only used in the
        ' non-opening branch.
        Dim fGirderInter As Double = 0
        Dim fTwallInter As Double = 0
        Dim fJlqInter As Double = 0

        Dim fGx As Double = 0

        ' Shared across both branches: the called helpers add intersection details to it, and
        ' GetDedectionsCheckContent reads it at the end.
        Dim zmInterInfo As New Microsoft.VisualBasic.Collection

        ' With a null or empty rule list nothing is selected and isExistOpening stays False, so
        ' unless isGenericModel is set the else branch runs with every collection left as Nothing.
        If (Not arrRule Is Nothing AndAlso arrRule.Count > 0) Then
            If (arrRule.Contains(StringTable.tzZZM)) Then
                ' The opening-like categories are first narrowed by FilterIntersectElement against
                ' curEle, while the other categories further down are assigned unfiltered from the
                ' class fields.
                tmpPoleAreaInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If ((Not tmpPoleAreaInterElem.colInterZM Is Nothing) AndAlso tmpPoleAreaInterElem.colInterZM.Count > 0) Then isExistOpening = True
            End If
            If (arrRule.Contains(StringTable.tzZMtj)) Then
                tmpPoleAreaInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If ((Not tmpPoleAreaInterElem.colInterMTJ Is Nothing) AndAlso tmpPoleAreaInterElem.colInterMTJ.Count > 0) Then isExistOpening = True
            End If
            ' Either of the two rules selects the same colDLJC source, so both rules together do
            ' not filter it twice.
            If (arrRule.Contains(StringTable.tzPL) OrElse arrRule.Contains(StringTable.tzPTDL)) Then
                tmpPoleAreaInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If ((Not tmpPoleAreaInterElem.colInterDLJC Is Nothing) AndAlso tmpPoleAreaInterElem.colInterDLJC.Count > 0) Then isExistOpening = True
            End If
            If (arrRule.Contains(StringTable.tzYJSJ)) Then
                tmpPoleAreaInterElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If ((Not tmpPoleAreaInterElem.colInterJSJ Is Nothing) AndAlso tmpPoleAreaInterElem.colInterJSJ.Count > 0) Then isExistOpening = True
            End If
            If (arrRule.Contains(StringTable.tzZJCL)) Then
                tmpPoleAreaInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If ((Not tmpPoleAreaInterElem.colInterJCL Is Nothing) AndAlso tmpPoleAreaInterElem.colInterJCL.Count > 0) Then isExistOpening = True
            End If
            If (arrRule.Contains(StringTable.tzSBJC)) Then
                tmpPoleAreaInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If ((Not tmpPoleAreaInterElem.colInterSBJC Is Nothing) AndAlso tmpPoleAreaInterElem.colInterSBJC.Count > 0) Then isExistOpening = True
            End If
            If (arrRule.Contains(StringTable.tzTxjcHeiti) OrElse arrRule.Contains(StringTable.tzTxjcql)) Then
                tmpPoleAreaInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If ((Not tmpPoleAreaInterElem.colInterTXJC Is Nothing) AndAlso tmpPoleAreaInterElem.colInterTXJC.Count > 0) Then isExistOpening = True
            End If
            If (arrRule.Contains(StringTable.tzZd)) Then
                tmpPoleAreaInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If ((Not tmpPoleAreaInterElem.colInterZD Is Nothing) AndAlso tmpPoleAreaInterElem.colInterZD.Count > 0) Then isExistOpening = True
            End If
            ' The tzZZ rule enables both the RFQ pole list and the K poles; the K poles only reach
            ' colInterPole through the merge on the next lines.
            If (arrRule.Contains(StringTable.tzZZ)) Then
                tmpPoleAreaInterElem.listInterRFQPole = colRFQPole
                colTmpKPole = colKPole
            End If
            If (arrRule.Contains(StringTable.tzGPole)) Then
                colTmpGPole = colGPole
            End If
            If (arrRule.Contains(StringTable.tzPole)) Then
                colTmpQPole = colQPole
            End If
            ' Merges the K and G pole collections into colInterPole, and the next call appends the
            ' Q poles, so several pole rules add up.
            AddTwoCollection(colTmpKPole, colTmpGPole, tmpPoleAreaInterElem.colInterPole)
            AddTwoCollection(colTmpQPole, Nothing, tmpPoleAreaInterElem.colInterPole)
            ' When tzZZTC is present, colInterPole is replaced by the whole colPole, which
            ' discards the K/G/Q merge built just above.
            If (arrRule.Contains(StringTable.tzZZTC)) Then
                tmpPoleAreaInterElem.colInterPole = colPole
                tmpPoleAreaInterElem.listInterRFQPole = colRFQPole
            End If

            If (arrRule.Contains(StringTable.tzQLBQ)) Then
                tmpPoleAreaInterElem.colInterTWall = colTwall
            End If

            '梁要扣减圈梁、排水沟盖
            If (arrRule.Contains(StringTable.tzLiang)) Then
                tmpPoleAreaInterElem.colInterGirder = colGirder
                tmpPoleAreaInterElem.listInterRFQGirder = colRFQGirder
            End If

            ' Runs whether or not a girder rule matched: colLJYInfo becomes girders plus the
            ' filtered JCL elements, and this combined set is what the girder-and-board helper
            ' receives in place of a girder collection.
            Call AddTwoCollection(tmpPoleAreaInterElem.colInterGirder, tmpPoleAreaInterElem.colInterJCL, colLJYInfo)

            '板要扣减台度、楼梯、圈梁
            If (arrRule.Contains(StringTable.tzBoard)) Then
                tmpPoleAreaInterElem.colInterBoard = colFloor
            End If

            If (arrRule.Contains(StringTable.tzSteps)) Then
                tmpPoleAreaInterElem.colInterStairsLanding = colStairsLanding
            End If

            ' colOverLJY takes the caller's colLJYParam only under this rule; otherwise the
            ' girder-and-board helper gets Nothing for it.
            If (arrRule.Contains(StringTable.tzLJY)) Then
                colOverLJY = colLJYParam
                tmpPoleAreaInterElem.colInterLJY = colLJY
            End If

            If (arrRule.Contains(StringTable.tzYZZ)) Then
                tmpPoleAreaInterElem.colInterYZZ = colYZZ
            End If

            If (arrRule.Contains(StringTable.tzYZL)) Then
                tmpPoleAreaInterElem.colInterYZL = colYZL
            End If
            If (arrRule.Contains(StringTable.tzYZQ)) Then
                ' YZQ and YZNEQ are both copied into the same colInterYZQ, so when both rules are
                ' present their elements end up as one deduction set.
                CopyCollection(colYZQ, tmpPoleAreaInterElem.colInterYZQ)
            End If
            If (arrRule.Contains(StringTable.tzYZNEQ)) Then
                CopyCollection(colYZNEQ, tmpPoleAreaInterElem.colInterYZQ)
            End If
            If (arrRule.Contains(StringTable.tzYZB)) Then
                tmpPoleAreaInterElem.colInterYZB = colYZB
            End If
            If (arrRule.Contains(StringTable.tzYZYTB)) Then
                tmpPoleAreaInterElem.colInterYZYTB = colYZYTB
                If ((Not tmpPoleAreaInterElem.colInterYZYTB Is Nothing) AndAlso tmpPoleAreaInterElem.colInterYZYTB.Count > 0) Then isExistOpening = True
            End If
            If (arrRule.Contains(StringTable.tzYZKTB)) Then
                tmpPoleAreaInterElem.colInterYZKTB = colYZKTB
                If ((Not tmpPoleAreaInterElem.colInterYZKTB Is Nothing) AndAlso tmpPoleAreaInterElem.colInterYZKTB.Count > 0) Then isExistOpening = True
            End If
            If (arrRule.Contains(StringTable.tzYZLT)) Then
                tmpPoleAreaInterElem.colInterYZLT = colYZLT
                If ((Not tmpPoleAreaInterElem.colInterYZLT Is Nothing) AndAlso tmpPoleAreaInterElem.colInterYZLT.Count > 0) Then isExistOpening = True
            End If

        End If


        ' Generic models always take the GetPoleSubArea path, even without openings.
        If (isExistOpening OrElse isGenericModel) Then
            ' Returns one deduction value per category, and zmInterInfo is filled along the way.
            Dim resultmodule As PoleModuleInfo = GetPoleSubArea(cursolid, curFaceArr, True, tmpPoleAreaInterElem, zmInterInfo, countItem)

            ' The formula shows radius and height converted from millimetres (divided by 1000) and
            ' each category value unchanged, which fits the subtraction below where those values
            ' are not rescaled.
            calcResult.formula = StringTable.tzSWBYZ & CTDbl(radius / 1000) & StringTable.tzSWBHeight & CTDbl(height / 1000) _
                & StringTable.tzZZScale & CTDbl(resultmodule.InterYZZModule) & StringTable.tzJLQScale & CTDbl(resultmodule.InterYZLModule) _
                & StringTable.tzYZQScale & CTDbl(resultmodule.InterYZQModule) & StringTable.tzYZNEQScale & CTDbl(resultmodule.InterYZNEQModule) _
                & StringTable.tzYTBScale & CTDbl(resultmodule.InterYZBModule) & StringTable.tzYZYTBScale & CTDbl(resultmodule.InterYZYTBModule) _
                & StringTable.tzYZKTBScale & CTDbl(resultmodule.InterYZKTBModule) & StringTable.tzYZGTQLScale & CTDbl(resultmodule.InterYZLTModule) _
                & StringTable.tzZMtjScale & CTDbl(resultmodule.InterMTJModule) & StringTable.tzPLScale & CTDbl(resultmodule.InterDLJCModule) _
                & StringTable.tzZdScale & CTDbl(resultmodule.InterZDModule) & StringTable.tzYJSJScale & CTDbl(resultmodule.InterJSJModule) _
                & StringTable.tzZJCLScale & CTDbl(resultmodule.InterJCLModule) & StringTable.tzTxjcScale & CTDbl(resultmodule.InterTXJCModule) _
                & StringTable.tzSBJCScale & CTDbl(resultmodule.InterSBJCModule) & StringTable.tzZMScale & CTDbl(resultmodule.InterZMModule) _
                & StringTable.tzZZTCScale & CTDbl(resultmodule.InterPoleModule) _
                & StringTable.tzQLBQScale & CTDbl(resultmodule.InterTWallModule) & StringTable.tzLiangScale & CTDbl(resultmodule.InterGirderModule) & StringTable.IDS_桁滂板 & CTDbl(resultmodule.InterRFQGirderModule) _
                & StringTable.tzBoardScale & CTDbl(resultmodule.InterBoardModule) _
                & StringTable.tzStepsScale & CTDbl(resultmodule.InterStairsLandingModule) _
                & StringTable.tzMCDScale & CTDbl(resultmodule.InterMCDModule) & StringTable.tzLJYScale & CTDbl(resultmodule.InterLJYModule)
            ' The lateral area is 2·3.14·r·h, converted from mm² by two divisions by 1000; for r =
            ' 300 and height = 3000 that gives 5 652 000 / 1 000 000 = 5.652, from which the
            ' summed module deductions are subtracted. Because 3.14 is used rather than Math.PI,
            ' the result is slightly below the exact cylinder area.
            calcResult.result = CDbl((radius * 3.14 * 2 * height / 1000 / 1000) - (resultmodule.InterYZZModule + resultmodule.InterYZLModule _
                                                        + resultmodule.InterYZLTModule + resultmodule.InterYZQModule + resultmodule.InterYZNEQModule _
                                                        + resultmodule.InterYZBModule + resultmodule.InterYZYTBModule + resultmodule.InterYZKTBModule _
                                                        + resultmodule.InterMTJModule + resultmodule.InterDLJCModule + resultmodule.InterZDModule _
                                                        + resultmodule.InterJSJModule + resultmodule.InterJCLModule + resultmodule.InterTXJCModule _
                                                        + resultmodule.InterSBJCModule + resultmodule.InterZMModule + resultmodule.InterPoleModule _
                                                        + resultmodule.InterTWallModule + resultmodule.InterGirderModule + resultmodule.InterRFQGirderModule _
                                                        + resultmodule.InterBoardModule + resultmodule.InterStairsLandingModule + resultmodule.InterMCDModule _
                                                        + resultmodule.InterLJYModule))
        Else
            ' Running totals in mm², filled ByRef by GetPoleModuleOverWallPoleArea; each is
            ' subtracted once in the result.
            Dim TotolYzzRtnMianJi As Double = 0
            Dim TotalGirderRtnMianJi As Double = 0
            Dim TotolYzlRtnMianJi As Double = 0
            Dim tmpYzqRtnMianJi As Double = 0
            Dim TotalYzyzArea As Double = 0
            Dim TotalJcqyInfoArea As Double = 0
            Dim yzbACMJ As Double = 0


            Dim WallAreaOverYZB As Double = 0

            ' The return value (curTotalArea) is a deduction in its own right, next to the ByRef
            ' totals. Only the YZZ, YZL, YZQ, TWall, pole, RFQ-pole and YZB collections are
            ' considered here; the opening categories cannot be non-empty on this path.
            Dim curTotalArea As Double = GetPoleModuleOverWallPoleArea(curEle, tmpPoleAreaInterElem.colInterYZZ, tmpPoleAreaInterElem.colInterYZL, tmpPoleAreaInterElem.colInterYZQ, _
                                                 tmpPoleAreaInterElem.colInterTWall, _
                                                       tmpPoleAreaInterElem.colInterPole, tmpPoleAreaInterElem.listInterRFQPole, Nothing, False, False, Nothing, False, PubModule.CGCondition, ListOverObjClass, _
                                                       TotolYzzRtnMianJi, TotolYzlRtnMianJi, tmpYzqRtnMianJi, TotalJcqyInfoArea, TotalYzyzArea, _
                                                       zmInterInfo, WallAreaOverYZB, tmpPoleAreaInterElem.colInterYZB, yzbACMJ)

            ' Adds the floor, girder/JCL, RFQ girder, stair landing and LJY overlaps, writing them
            ' to the f… variables and TotalGirderRtnMianJi; nothing is returned.
            Call GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, tmpPoleAreaInterElem.colInterBoard, _
                                                    colLJYInfo, tmpPoleAreaInterElem.listInterRFQGirder, tmpPoleAreaInterElem.colInterStairsLanding, _
                                                     False, False, False, _
                                                     PubModule.CGCondition, ListOverObjClass, colOverLJY, Nothing, fTwallInter, fBoardInter, TotalGirderRtnMianJi, _
                                                     fJlqInter, fGirderInter, fGx, zmInterInfo)

            ' Every deduction shown in the text is converted from mm² to m² (two divisions by
            ' 1000), so the figures match the final result.
            calcResult.formula = StringTable.tzSWBYZ & CTDbl(radius / 1000) & StringTable.tzSWBHeight & CTDbl(height / 1000) _
                & StringTable.tzZZGJ & CTDbl(TotolYzzRtnMianJi / 1000 / 1000) & StringTable.tzJLQGJ _
                                    & CTDbl(TotolYzlRtnMianJi / 1000 / 1000) & StringTable.tzYZQGJ & CTDbl(tmpYzqRtnMianJi / 1000 / 1000) _
                                    & StringTable.tzYZYTBGJ & CTDbl(yzbACMJ / 1000 / 1000) & StringTable.tzYTBGJ & CTDbl(WallAreaOverYZB / 1000 / 1000) _
                                    & StringTable.tzZZTC & CTDbl(TotalJcqyInfoArea / 1000 / 1000) & StringTable.tzYZGTQLGJ & CTDbl(TotalYzyzArea / 1000 / 1000) _
                                    & StringTable.tzQLBQ & CTDbl(curTotalArea / 1000 / 1000) & StringTable.tzLiang & CTDbl(fBoardInter / 1000 / 1000) _
                                    & StringTable.IDS_桁滂板 & CTDbl(TotalGirderRtnMianJi / 1000 / 1000) & StringTable.tzBoardJG & CTDbl(fGirderInter / 1000 / 1000) _
                                    & StringTable.tzStepsJG & CTDbl(fTwallInter / 1000 / 1000) & StringTable.tzMCD & CTDbl(fJlqInter / 1000 / 1000) _
                                    & StringTable.tzLJY & CTDbl(fGx / 1000 / 1000)

            ' Subtracts every deduction in mm² and only then divides by 1 000 000, unlike the
            ' other branch, which converts the lateral area before subtracting. A result below
            ' zero is not clamped.
            calcResult.result = (radius * 3.14 * 2 * height - TotolYzzRtnMianJi - TotolYzlRtnMianJi - tmpYzqRtnMianJi - yzbACMJ - _
                         WallAreaOverYZB - TotalJcqyInfoArea - TotalYzyzArea - curTotalArea - fBoardInter - fGirderInter - fTwallInter - fJlqInter - fGx - TotalGirderRtnMianJi _
                         ) / 1000 / 1000
        End If

        ' Runs after either branch, using the intersection records gathered in zmInterInfo.
        Call GetDedectionsCheckContent(curFaceArr, zmInterInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)


    End Sub

    ''' <summary>
    ''' 计算圆柱基础面积
    ''' </summary>
    ''' <param name="radius"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcQZCircleJSJ(ByVal elem As Element, ByVal cursolid As Autodesk.Revit.DB.Solid, ByVal curFaceArr As FaceArray, _
                              ByVal radius As Double, ByVal zcHeight As Double, _
                              ByVal arrRule As ArrayList, _
                              ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' The board collection is used only when the rule list asks for boards; otherwise
        ' GetPoleBoardAverPly receives Nothing.
        Dim colTmpBoard As Microsoft.VisualBasic.Collection = Nothing
        Dim zmInterInfo As New Microsoft.VisualBasic.Collection
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 AndAlso arrRule.Contains(StringTable.tzBoard) Then
            colTmpBoard = colFloor
        End If
        Dim totalPoleArea As Double = 0.0

        ' The returned value is in millimetres: it is shown divided by 1000 under the thickness
        ' label and subtracted from height below.
        totalPoleArea = GetPoleBoardAverPly(curEle, CurGraphy, colTmpBoard, Nothing, Nothing, Nothing, False, CGCondition, Nothing, Nothing, Nothing, Nothing, zmInterInfo)
        calcResult.formula = StringTable.tzSWJJScale & CTDbl(radius / 1000) & StringTable.tzSWJJHeight & CTDbl(height / 1000) & StringTable.tzJJThickness & CTDbl(totalPoleArea / 1000) & ""
        ' Perimeter 2·3.14·r plus a fixed 3600 (2·1800), times the reduced height, in mm²
        ' converted to m². For r = 300, height = 3000 and a returned value of 200: (1884 + 3600) ×
        ' 2800 = 15 355 200, giving 15.3552.
        calcResult.result = ((radius * 3.14 * 2 + 2 * 1800) * (height - totalPoleArea) / 1000 / 1000)
        ' zmInterInfo holds whatever GetPoleBoardAverPly added to it.
        Call GetDedectionsCheckContent(curFaceArr, zmInterInfo, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
End Class
