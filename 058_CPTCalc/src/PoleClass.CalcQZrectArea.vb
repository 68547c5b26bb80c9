' Computes a surface-area quantity for a rectangular pole and writes both a readable formula
' string and a numeric result into calcResult. CalcQZrectArea first uses the rule codes in arrRule
' to fill a PoleAreaInterElem with the neighbouring element collections to deduct. If an overlap
' was found, or isGenericModel is set, it subtracts per-category values from GetPoleSubArea.
' Otherwise it subtracts square-millimetre areas returned ByRef by a wall routine and then a
' girder/board routine. CalcQZRectJSJ scales the perimeter plus a fixed addend by the height less
' the average board thickness. Both methods read class state such as curEle, height and the
' element collections, and both end by handing their collected deduction items to
' GetDedectionsCheckContent.
Option Explicit On

Imports Autodesk.Revit.DB

Imports CADLib
Imports CADLib.Geometry
Imports GeoCalcLib
Imports GrComponent
Imports GrComponent.Model
Imports GrComponent.Enums
Imports GrComponent.Utils
Imports CptLib
Imports ComLib
Imports CptLib.Utils
Imports CptCommonLib
Imports PGCenterCore
Imports ElevationLib

Partial Public Class PoleClass
    Inherits BaseGraphy


    '载入参数


    Private Sub CalcQZrectArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, xVal As Double, yVal As Double, zcHeight As Double, arrRule As ArrayList, mbGirderCondition As Double, colLJYParam As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)

        ' inter carries the collections of each category to intersect with; a field not assigned
        ' below keeps whatever default PoleAreaInterElem gives it.
        Dim inter As New PoleAreaInterElem

        ' These locals are declared without an initializer, so each stays Nothing unless its rule
        ' code is present. That Nothing is what AddTwoCollection receives for a missing category.
        Dim colKPole, colQPole, colGPole As Collection
        ' This flag chooses the branch at the If below. Only categories passed through
        ' FilterIntersectElement, plus the YZYTB, YZKTB and YZLT slabs, can raise it. Pole, wall,
        ' girder and board collections are assigned without touching it.
        Dim isHaveOverlapObj As Boolean = False '设置是否有相互叠加的对象

        '遍历的时候同时得到墙上一点
        Dim lstOverObj As List(Of OverObjClass) = Nothing
        ' This holds the merge of the girder and JCL collections and is read only by the
        ' girder/board routine in the Else branch.
        Dim colGirderLintersectJCL As Collection = Nothing
        ' This stays Nothing unless the GZ_LJY rule is present, so colLJYParam reaches the
        ' girder/board routine only under that rule.
        Dim colLJYTemp As Collection = Nothing

        ' These start at 0 and are filled ByRef by GetPoleModuleOverGirderAndBoardArea; a value
        ' the routine leaves unchanged subtracts nothing.
        Dim mbGirderUpToBoardLeftArea As Double = 0
        Dim justGirderLeftInterArea As Double = 0
        '遍历的时候同时得到UpToBoard的底部相交平面面积
        Dim mbGirderUpToBoardArea As Double = 0
        Dim justGirderBottomInterArea As Double = 0
        Dim justGirderRightInterArea As Double = 0

        ' Deduction items gathered by the helper routines in either branch accumulate here and are
        ' passed to GetDedectionsCheckContent at the end.
        Dim colPoleCalc4 As New Collection
#Region "得到需要相交的对象"
        ' With arrRule Nothing or empty, no category is filled and the flag stays False, so the
        ' branch then depends on isGenericModel alone.
        If (Not arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ConstValue.RuleConst.YSJ_ZM) Then
                ' Only the elements FilterIntersectElement keeps for curEle are stored, and a
                ' non-empty result forces the sub-area branch.
                inter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not inter.colInterZM Is Nothing AndAlso inter.colInterZM.Count > 0 Then isHaveOverlapObj = True
            End If
            If arrRule.Contains(ConstValue.RuleConst.YSJ_MTJ) Then
                inter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not inter.colInterMTJ Is Nothing AndAlso inter.colInterMTJ.Count > 0 Then isHaveOverlapObj = True
            End If
            ' Either of these two rule codes enables the DLJC category.
            If arrRule.Contains(ConstValue.RuleConst.YSJ_DLJC) OrElse arrRule.Contains(ConstValue.RuleConst.YSJ_DMSZ_DLJL) Then
                inter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not inter.colInterDLJC Is Nothing AndAlso inter.colInterDLJC.Count > 0 Then isHaveOverlapObj = True

            End If

            '集水井
            If arrRule.Contains(ConstValue.RuleConst.YSJ_JSJ) Then
                inter.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not inter.colInterJSJ Is Nothing AndAlso inter.colInterJSJ.Count > 0 Then isHaveOverlapObj = True
            End If

            '基础梁
            If arrRule.Contains(ConstValue.RuleConst.YSJ_JCL) Then
                inter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not inter.colInterJCL Is Nothing AndAlso inter.colInterJCL.Count > 0 Then isHaveOverlapObj = True
            End If

            ' As with DLJC, either rule code enables the TXJC category.
            If arrRule.Contains(ConstValue.RuleConst.YSJ_DMSZ) OrElse arrRule.Contains(ConstValue.RuleConst.YSJ_DMSZ_TXJC) Then
                inter.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not inter.colInterTXJC Is Nothing AndAlso inter.colInterTXJC.Count > 0 Then isHaveOverlapObj = True
            End If
            If arrRule.Contains(ConstValue.RuleConst.YSJ_ZD) Then
                inter.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not inter.colInterZD Is Nothing AndAlso inter.colInterZD.Count > 0 Then isHaveOverlapObj = True
            End If
            If arrRule.Contains(ConstValue.RuleConst.YSJ_OPE_EQUIP_BASE) Then
                inter.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not inter.colInterSBJC Is Nothing AndAlso inter.colInterSBJC.Count > 0 Then isHaveOverlapObj = True
            End If

            '矩形砼柱
            If arrRule.Contains(ConstValue.RuleConst.YSJ_KPOLE) Then
                ' The KPOLE rule also sets listInterRFQPole, which the PIER rule below assigns the
                ' same way.
                inter.listInterRFQPole = colRFQPole
                colKPole = Me.colKPole
            End If

            '国标柱
            If arrRule.Contains(ConstValue.RuleConst.YSJ_GB) Then
                colGPole = Me.colGPole
            End If

            '圆形砼柱
            If arrRule.Contains(ConstValue.RuleConst.YSJ_QPOLE) Then
                colQPole = Me.colQPole
            End If

            ' K and G poles are merged first and Q poles appended second. The PIER rule then
            ' replaces inter.colInterPole entirely with colPole, discarding this merge.
            AddTwoCollection(colKPole, colGPole, inter.colInterPole)
            AddTwoCollection(colQPole, Nothing, inter.colInterPole)

            If arrRule.Contains(ConstValue.RuleConst.YSJ_PIER) Then
                inter.colInterPole = colPole
                inter.listInterRFQPole = colRFQPole
            End If

            '隔墙
            If arrRule.Contains(ConstValue.RuleConst.YSJ_TWALL) Then
                inter.colInterTWall = colTwall
            End If

            '梁
            If arrRule.Contains(ConstValue.RuleConst.YSJ_LIANG) Then
                inter.colInterGirder = colGirder
                inter.listInterRFQGirder = colRFQGirder
            End If

            ' This runs after the girder and JCL steps so the merge sees both. Without the LIANG
            ' rule, only the filtered JCL elements (if any) take part.
            AddTwoCollection(inter.colInterGirder, inter.colInterJCL, colGirderLintersectJCL)

            If arrRule.Contains(ConstValue.RuleConst.YSJ_BOARD) Then
                inter.colInterBoard = colFloor
            End If

            '楼梯平台板
            If arrRule.Contains(ConstValue.RuleConst.YSJ_STAIRS_LANDING) Then
                inter.colInterStairsLanding = colStairsLanding
            End If

            If arrRule.Contains(ConstValue.RuleConst.GZ_LJY) Then
                colLJYTemp = colLJYParam
                inter.colInterLJY = colLJY
            End If

            '压顶一
            If arrRule.Contains(ConstValue.RuleConst.GZ_YZZ) Then
                inter.colInterYZZ = colYZZ
            End If

            '压顶二
            If arrRule.Contains(ConstValue.RuleConst.GZ_YZL) Then
                inter.colInterYZL = colYZL
            End If

            '压顶圈
            If arrRule.Contains(ConstValue.RuleConst.GZ_YZQ) Then
                ' YZQ and YZNEQ are both copied into the same inter.colInterYZQ rather than
                ' assigned by reference as the other categories are.
                CopyCollection(colYZQ, inter.colInterYZQ)
            End If

            '压顶圈
            If arrRule.Contains(ConstValue.RuleConst.GZ_YZNEQ) Then
                CopyCollection(colYZNEQ, inter.colInterYZQ)
            End If

            '圈梁板
            If arrRule.Contains(ConstValue.RuleConst.ZHU_YZB) Then
                inter.colInterYZB = colYZB
            End If

            '砼压顶板
            If arrRule.Contains(ConstValue.RuleConst.ZHU_YZYTB) Then
                inter.colInterYZYTB = colYZYTB
                ' A non-empty YZYTB collection is enough to send the calculation down the sub-area
                ' branch, even if nothing else overlaps.
                If Not inter.colInterYZYTB Is Nothing AndAlso inter.colInterYZYTB.Count > 0 Then isHaveOverlapObj = True
            End If

            '砼勒脚板
            If arrRule.Contains(ConstValue.RuleConst.ZHU_YZKTB) Then
                inter.colInterYZKTB = colYZKTB
                If Not inter.colInterYZKTB Is Nothing AndAlso inter.colInterYZKTB.Count > 0 Then isHaveOverlapObj = True
            End If


            '滴水槽
            If arrRule.Contains(ConstValue.RuleConst.ZHU_YZLT) Then
                inter.colInterYZLT = colYZLT
                If Not inter.colInterYZLT Is Nothing AndAlso inter.colInterYZLT.Count > 0 Then isHaveOverlapObj = True
            End If


        End If
#End Region

        ' The sub-area branch subtracts ready-made per-category values, while the Else branch
        ' works from square-millimetre areas measured against the wall.
        If isHaveOverlapObj OrElse isGenericModel Then

            ' The returned PoleModuleInfo holds one value per category, and GetPoleSubArea also
            ' receives colPoleCalc4 to record its deduction items.
            Dim doubleArr As PoleModuleInfo = GetPoleSubArea(cursolid, curFaceArr, True, inter, colPoleCalc4, countItem)


            ' Dimensions are printed in metres (divided by 1000), followed by each category value
            ' in a fixed order. The categories listed must stay in step with the sum in the result
            ' line below.
            calcResult.formula = ConstValue.StrFormulaValue.YSJ_ZHU_HJ_QZ_RECT & CTDbl(xVal / 1000) _
                & ConstValue.StrFormulaValue.SECTION_BC & CTDbl(yVal / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(height / 1000) _
                & ConstValue.StrFormulaValue.YSJ_YZZ & CTDbl(doubleArr.InterYZZModule) _
                & ConstValue.StrFormulaValue.YSJ_YZL & CTDbl(doubleArr.InterYZLModule) _
                & ConstValue.StrFormulaValue.YSJ_YZQ & CTDbl(doubleArr.InterYZQModule) _
                & ConstValue.StrFormulaValue.YSJ_YZNEQ & CTDbl(doubleArr.InterYZNEQModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_YZB & CTDbl(doubleArr.InterYZBModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_YZYTB & CTDbl(doubleArr.InterYZYTBModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_YZKTB & CTDbl(doubleArr.InterYZKTBModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_YZLT & CTDbl(doubleArr.InterYZLTModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_MTJ & CTDbl(doubleArr.InterMTJModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_JCDL & CTDbl(doubleArr.InterDLJCModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_ZD & CTDbl(doubleArr.InterZDModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_JSJ & CTDbl(doubleArr.InterJSJModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_JCL & CTDbl(doubleArr.InterJCLModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_TXJC & CTDbl(doubleArr.InterTXJCModule) _
                & ConstValue.StrFormulaValue.YSJ_FX_SBJC & CTDbl(doubleArr.InterSBJCModule) _
                & ConstValue.StrFormulaValue.YSJ_ZM & CTDbl(doubleArr.InterZMModule) _
                & ConstValue.StrFormulaValue.YSJ_ZHU & CTDbl(doubleArr.InterPoleModule) _
                & ConstValue.StrFormulaValue.YSJ_GEQIANG & CTDbl(doubleArr.InterTWallModule) _
                & ConstValue.StrFormulaValue.YSJ_LIANG & CTDbl(doubleArr.InterGirderModule) _
                & ConstValue.StrFormulaValue.YSJ_ECLIANG & CTDbl(doubleArr.InterRFQGirderModule) _
                & ConstValue.StrFormulaValue.YSJ_BOARD & CTDbl(doubleArr.InterBoardModule) _
                & ConstValue.StrFormulaValue.YSJ_STAIRS_LANDING & CTDbl(doubleArr.InterStairsLandingModule) _
                & ConstValue.StrFormulaValue.YSJ_MCD & CTDbl(doubleArr.InterMCDModule) _
                & ConstValue.StrFormulaValue.YSJ_LJY & CTDbl(doubleArr.InterLJYModule)

            ' The gross side area is the perimeter times the height, converted from mm² by
            ' dividing by 1000 twice. The category values are subtracted without rescaling. For
            ' example, xVal 400, yVal 600 and height 3000 give 2000 × 3000 = 6,000,000 mm², which
            ' is 6.0 before deductions.
            calcResult.result = ((xVal + yVal) * 2 * height / 1000 / 1000) _
                - (doubleArr.InterYZZModule + doubleArr.InterYZLTModule + doubleArr.InterYZLModule + doubleArr.InterYZQModule _
                   + doubleArr.InterYZNEQModule + doubleArr.InterYZBModule + doubleArr.InterYZYTBModule + doubleArr.InterYZKTBModule + doubleArr.InterMTJModule + doubleArr.InterDLJCModule + doubleArr.InterZDModule _
                   + doubleArr.InterJSJModule + doubleArr.InterJCLModule + doubleArr.InterTXJCModule + doubleArr.InterSBJCModule + doubleArr.InterZMModule _
                   + doubleArr.InterPoleModule + doubleArr.InterTWallModule + doubleArr.InterGirderModule + doubleArr.InterRFQGirderModule + doubleArr.InterBoardModule + doubleArr.InterStairsLandingModule + doubleArr.InterMCDModule + doubleArr.InterLJYModule)

        Else

            '求得毛脚砖，垫层，散水等都在墙上的相交部分
            Dim mbBoardInterArea, mbZMInterArea, mbQQInterArea, mbBrickInterArea As Double

            ' This is the function's return value; the other wall-side areas come back through
            ' ByRef arguments.
            Dim mbAllOverInterArea As Double = 0


            Dim mbGirderInterLen As Double
            Dim mbTotalWallArea As Double
            Dim drawTotalYZLen As Double

            '获得墙上的相应的区域
            mbAllOverInterArea = GetPoleModuleOverWallPoleArea(curEle, inter.colInterYZZ, inter.colInterYZL, inter.colInterYZQ _
                                                               , inter.colInterTWall, inter.colInterPole, inter.listInterRFQPole, Nothing, False, False, Nothing,
                                                               False, PubModule.CGCondition, lstOverObj, mbTotalWallArea, mbGirderInterLen _
                                                               , mbBrickInterArea, mbZMInterArea, drawTotalYZLen, colPoleCalc4, mbBoardInterArea, inter.colInterYZB, mbQQInterArea)

            Dim justBoardBottomIntersectArea As Double = 0
            ' This fills the girder and board accumulators declared at the top, using the merged
            ' girder/JCL collection and colLJYTemp.
            GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, inter.colInterBoard, colGirderLintersectJCL, inter.listInterRFQGirder, inter.colInterStairsLanding, False, False, False, PubModule.CGCondition, lstOverObj, colLJYTemp, Nothing, mbGirderUpToBoardArea, mbGirderUpToBoardLeftArea, justBoardBottomIntersectArea, justGirderBottomInterArea _
                                                , justGirderLeftInterArea, justGirderRightInterArea, colPoleCalc4)

            ' Each square-millimetre term is printed divided by 1000 twice, and the terms appear
            ' in the same order as the subtraction in the result line below.
            calcResult.formula = ConstValue.StrFormulaValue.YSJ_ZHU_HJ_QZ_RECT & CTDbl(xVal / 1000) _
                & ConstValue.StrFormulaValue.SECTION_BC & CTDbl(yVal / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(height / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(mbTotalWallArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(mbGirderInterLen / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(mbBrickInterArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.YSJ_YZYTB & CTDbl(mbQQInterArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(mbBoardInterArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(mbZMInterArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(drawTotalYZLen / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(mbAllOverInterArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(mbGirderUpToBoardLeftArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.YSJ_ECLIANG & CTDbl(justBoardBottomIntersectArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(justGirderLeftInterArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.YSJ_LIANG & CTDbl(mbGirderUpToBoardArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(justGirderBottomInterArea / 1000 / 1000) _
                & ConstValue.StrFormulaValue.SUB & CTDbl(justGirderRightInterArea / 1000 / 1000)

            ' All terms are in mm² and subtracted before one conversion. For example, a gross area
            ' of 6,000,000 with deductions totalling 500,000 gives 5,500,000 / 1,000,000 = 5.5.
            calcResult.result = ((xVal + yVal) * 2 * height - mbTotalWallArea - mbGirderInterLen - mbBrickInterArea _
                        - mbQQInterArea - (mbBoardInterArea) - mbZMInterArea - (drawTotalYZLen) - mbAllOverInterArea - (mbGirderUpToBoardLeftArea) _
                        - (justGirderLeftInterArea) - mbGirderUpToBoardArea - (justGirderBottomInterArea) _
                        - (justGirderRightInterArea) - (justBoardBottomIntersectArea)) / 1000 / 1000

        End If
        ' This runs after either branch, so the check content always reflects whatever items
        ' colPoleCalc4 gathered.
        GetDedectionsCheckContent(curFaceArr, colPoleCalc4, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


    ''' <summary>
    ''' Only the YSJ_BOARD rule is consulted here; every other category is ignored.
    ''' </summary>
    Private Sub CalcQZRectJSJ(ByVal elem As Element, cursolid As Solid, curFaceArr As FaceArray, ByVal xVal As Double, ByVal yVal As Double, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)

        Dim colBoard As Collection = Nothing
        Dim colPoleCalc2 As New Collection

        ' Without the board rule, colBoard stays Nothing and is passed as such to the thickness
        ' routine.
        If (Not arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ConstValue.RuleConst.YSJ_BOARD) Then
                colBoard = colFloor
            End If
        End If
        Dim boardDedectArea As Double = 0
        ' The average board thickness returned here is subtracted from the height. The same call
        ' records its deduction items in colPoleCalc2.
        Dim mbBoardThickness As Double = GetPoleBoardAverPly(curEle, CurGraphy,
            colBoard, Nothing, Nothing, Nothing, False, PubModule.CGCondition, boardDedectArea, Nothing, Nothing, Nothing, colPoleCalc2)


        ' The formula shows the section and height in metres and the board thickness, then closes
        ' with END_BRACE.
        calcResult.formula = ConstValue.StrFormulaValue.YSJ_JZ & CTDbl(xVal / 1000) _
            & ConstValue.StrFormulaValue.SECTION_BC & CTDbl(yVal / 1000) _
            & ConstValue.StrFormulaValue.SUB & CTDbl(height / 1000) _
            & ConstValue.StrFormulaValue.SUB & CTDbl(mbBoardThickness / 1000) _
            & ConstValue.StrFormulaValue.END_BRACE
        ' For example, xVal 400, yVal 600, height 3000 and a thickness of 120 give (2000 + 3600) ×
        ' 2880 = 16,128,000, which is 16.128 after dividing by 1000 twice.
        calcResult.result = ((xVal + yVal) * 2 + 3600) * (height - mbBoardThickness) / 1000 / 1000
        ' The items gathered by GetPoleBoardAverPly are passed on as this result's deduction check
        ' content.
        GetDedectionsCheckContent(curFaceArr, colPoleCalc2, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub

End Class
