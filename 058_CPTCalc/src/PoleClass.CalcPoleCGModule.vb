' Computes the pour (浇筑) formwork quantity of a pole element in two variants that differ in where
' the pour height and conditions come from. Each scales the incoming calcResult by the pole's net
' height in metres less a compare height, then subtracts the contact areas of intersecting
' members, appending every term to the formula text. Special or generic components get their
' deductions from GetPoleSubArea on a solid cut by horizontal half-spaces. All other poles get
' them from GetPoleModuleOverWallPoleArea and GetPoleModuleOverGirderAndBoardArea. Both variants
' read class state such as upheight, zcDownHeight, zcHeight and curEle, and both end with the
' split-mode floor multiplier and GetDedectionsCheckContent.
Imports Autodesk.Revit.DB
Imports ElevationLib.ProgressBarClass
Imports CommonLib.IntersectClass
Imports Graphics2DLib.VisualizeClass
Imports SqlDB.SysDataBase
Imports RevitLib.RevitVersionClass
Imports System.Security.Cryptography
Imports GraphicsMathLib.SpaceMath
Imports ProjectXmlAndImge.ImageShow
Imports System.Math
Imports ElevationLib.MemoryProperDataClass
Imports CadLib
Imports BaseControlLib.BaseControls
Imports BaseControlLib.WinSingleShowClass
Imports ElevationLib.ElevationClass
Imports RevitTranCxSolid
Imports CPTCalc.HeadVarLib
Imports SqlDB
Imports CptLib
Imports ComponentLib
Imports CommonLib
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI
Imports System.Windows.Media.Media3D

Partial Public Class PoleClass
    Inherits BaseGraphy



    ''' <summary>
    ''' 浇筑
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="curSolid"></param>
    ''' <param name="curFaceArr"></param>
    ''' <param name="CGCondition"></param>
    ''' <param name="mbGirderCondition"></param>
    ''' <param name="CGAddFloormode"></param>
    ''' <param name="CGSplitmode"></param>
    ''' <param name="CGAreamode">浇筑按照常量</param>
    ''' <param name="poleInterElem"></param>
    ''' <param name="uscolLJCParam">模板和零件的材料信息</param>
    ''' <param name="calcItem"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <param name="characteristic"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.[NoInlining])>
    Private Sub CalcPoleCGModule(ByVal elem As Element, ByVal curSolid As Solid, ByVal curFaceArr As FaceArray,
                           ByVal isKQPole As Boolean, ByVal isSubSpecialCpt As Boolean, ByVal CGCondition As Double,
                           ByVal mbGirderCondition As Double, ByVal CGAddFloormode As String, ByVal CGSplitmode As String, ByVal CGAreamode As String,
                           ByVal poleInterElem As PoleAreaInterElem, ByVal uscolLJCParam As Collection,
                           ByVal calcItem As String,
                           ByRef calcResult As CalcResult, ByRef col3DCheckId As Collection, ByVal characteristic As String)

        ' In oneSpaceName mode the compare height is zero and the pour-by-type flag given to the
        ' area helpers is off. Otherwise the compare height is CGCondition and the flag is on; for
        ' example, CGCondition 1200 gives compareHeight 1200.
        Dim compareHeight As Double = 0
        Dim isExcuteCGMoudleCalcFortype As Boolean = False
        '浇筑是否按照长度计算
        If CGAreamode = oneSpaceName Then
            compareHeight = 0
            isExcuteCGMoudleCalcFortype = False
        Else
            compareHeight = CGCondition
            isExcuteCGMoudleCalcFortype = True
        End If

        ' Heights are in millimetres, as the 304.8 feet conversion below shows. Example: upheight
        ' 4500 and zcDownHeight 0 give 4500.
        Dim poleCGHeight As Integer = upheight - zcDownHeight
        '(获取地下净高)
        '实体所包含的数据量太大，一地下有些特例获取的结果不正确，地下找另一种获数据，却记录数据

        If IsHaveCTDownPiller(m_doc, m_app, curEle) = True Then
            Dim upLimitHeight As Integer = 0
            Dim downLimitHeight As Integer = 0
            ' When IsHaveCTDownPiller reports true for curEle, the limits written back by
            ' GetPoleAbsoluteUDHeight replace the height computed above.
            GetPoleAbsoluteUDHeight(m_doc, curEle, upLimitHeight, downLimitHeight)
            poleCGHeight = upLimitHeight - downLimitHeight
        End If


        ' Only a remark is added here; the formula and result still use poleCGHeight.
        If isPoleAmountByHeight = True Then
            calcResult.remark &= "高度用总长" & CTDbl(zcHeight) & "代入计算，"

        End If


        ' The formula text and the result change together, both in metres. Example: 4500 and 1200
        ' give the term 4.5-1.2, and the result is multiplied by 3.3.
        calcResult.formula &= "(" & CTDbl(poleCGHeight / 1000) & "-" & CTDbl(compareHeight / 1000) & ")"

        ' The result is scaled, not replaced, so the caller must already have set
        ' calcResult.result; a zero there stays zero.
        calcResult.result *= ((poleCGHeight - compareHeight) / 1000)


        '处理浇筑相关的计算和信息

        GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
        '得到最终的第一个异形增加层数
        Dim AddFloorAmount As Integer = 0
        ' ZJCCondition was just passed to GetJLCGZJCCondition. CGCondition is a ByVal parameter,
        ' so anything that call writes to it stays local to this method.
        If ZJCCondition > 0 Then

            ' GetAddfloor returns the remark text and sets AddFloorAmount, which the split mode at
            ' the end multiplies by.
            calcResult.remark &= GetAddfloor(zcHeight, CGCondition, ZJCCondition, CGAddFloormode, AddFloorAmount) & "，"
            ' This is an assignment, not an append, so any earlier characteristic on calcResult is
            ' replaced.
            calcResult.characteristic = characteristic & "(" & AddFloorAmount & "层)，"

        End If

        '20190228不是特例，用计算模型的端头方式计算净面积(iscutwithhalfspace)，先传特例构件的实体，处理特例构件自己的计算 
        If isSubSpecialCpt = True OrElse isGenericModel = True Then
            Dim curCGSolid As Solid = curSolid
            Dim CurCGFaceArr As FaceArray = curFaceArr

            '分段浇筑（其实是普通砖混计算模型的需求），截取其中一段
            If CGAreamode = oneAreaName Then
                ' The plane sits at the pole bottom plus CGCondition, converted from millimetres
                ' to Revit feet by 304.8, with its normal pointing up. CutWithHalfSpace keeps the
                ' side the normal points to, so only the part above that level remains. Example: 0
                ' + 1200 places the plane at about 3.94 ft.
                Dim m_curPlane3 As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                curCGSolid = BooleanOperationsUtils.CutWithHalfSpace(curSolid, m_curPlane3)
                ' The faces are rebuilt from the cut solid so that GetPoleSubArea measures the
                ' same part.
                CurCGFaceArr = GetPoleMoudle(curCGSolid)

            End If

            Dim poleSubArea As PoleModuleInfo = GetPoleSubArea(curCGSolid, CurCGFaceArr, isKQPole, poleInterElem, col3DCheckId, calcItem)

            ' These 24 deductions are subtracted as returned, without the 1000 × 1000 division
            ' used in the other branch.
            calcResult.formula &= "-" & CTDbl(poleSubArea.InterYZZModule) & "-" & CTDbl(poleSubArea.InterYZLModule) & "-" & CTDbl(poleSubArea.InterYZQModule) & "-" & CTDbl(poleSubArea.InterYZNEQModule) & "-" & CTDbl(poleSubArea.InterYZBModule) & "-" & CTDbl(poleSubArea.InterYZYTBModule) & "-" & CTDbl(poleSubArea.InterYZKTBModule) & "-" & CTDbl(poleSubArea.InterYZLTModule) & "-" & CTDbl(poleSubArea.InterMTJModule) & "-" & CTDbl(poleSubArea.InterDLJCModule) & "-" & CTDbl(poleSubArea.InterZDModule) & "-" & CTDbl(poleSubArea.InterJSJModule) & "-" & CTDbl(poleSubArea.InterJCLModule) & "-" & CTDbl(poleSubArea.InterTXJCModule) & "-" & CTDbl(poleSubArea.InterSBJCModule) & "-" & CTDbl(poleSubArea.InterZMModule) & "-" & CTDbl(poleSubArea.InterPoleModule) & "-" & CTDbl(poleSubArea.InterTWallModule) & "-" & CTDbl(poleSubArea.InterGirderModule) & "-" & CTDbl(poleSubArea.InterRFQGirderModule) & "-" & CTDbl(poleSubArea.InterBoardModule) & "-" & CTDbl(poleSubArea.InterStairsLandingModule) & "-" & CTDbl(poleSubArea.InterMCDModule) & "-" & CTDbl(poleSubArea.InterLJYModule)
            ' A new PoleModuleInfo deduction must be added both here and to the formula line
            ' above, or the text and the number will disagree.
            calcResult.result -= (poleSubArea.InterYZZModule + poleSubArea.InterYZLModule + poleSubArea.InterYZQModule + poleSubArea.InterYZNEQModule + poleSubArea.InterYZBModule + poleSubArea.InterYZYTBModule + poleSubArea.InterYZKTBModule + poleSubArea.InterYZLTModule + poleSubArea.InterMTJModule + poleSubArea.InterDLJCModule + poleSubArea.InterZDModule + poleSubArea.InterJSJModule + poleSubArea.InterJCLModule + poleSubArea.InterTXJCModule + poleSubArea.InterSBJCModule + poleSubArea.InterZMModule + poleSubArea.InterPoleModule + poleSubArea.InterTWallModule + poleSubArea.InterGirderModule + poleSubArea.InterRFQGirderModule + poleSubArea.InterBoardModule + poleSubArea.InterStairsLandingModule + poleSubArea.InterMCDModule + poleSubArea.InterLJYModule)
        Else


            '计算地下要扣减的圈、板等
            Dim colOverGirder As Collection = Nothing
            ' Girders and JCL items are merged so that the girder-and-board helper deducts them
            ' together. colOverGirder starts as Nothing and receives the merged collection.
            AddTwoCollection(poleInterElem.colInterGirder, poleInterElem.colInterJCL, colOverGirder)

            Dim olistOverObj As List(Of OverObjClass) = Nothing

            Dim OverWallArea As Double = 0
            Dim OverGirderArea As Double = 0
            Dim OverZhuArea1 As Double = 0
            Dim YZBView As Double = 0
            Dim OverMCDArea As Double = 0
            Dim OverMTJGirderArea As Double = 0
            Dim OverJCLArea As Double = 0
            Dim OverRFQGirderArea As Double = 0

            Dim OverWallPoleArea As Double
            ' Returns the wall-and-pole overlap and fills the wall, girder, pole, MTJ, JCL, MCD
            ' and YZB view totals passed to it. The same olistOverObj variable then goes to the
            ' second helper.
            OverWallPoleArea = GetPoleModuleOverWallPoleArea(curEle, poleInterElem.colInterYZZ,
                                                poleInterElem.colInterYZL, poleInterElem.colInterYZQ, poleInterElem.colInterTWall,
                                                poleInterElem.colInterPole, poleInterElem.listInterRFQPole,
                                                Nothing, False, False, Nothing, isExcuteCGMoudleCalcFortype, CGCondition,
                                                olistOverObj, OverWallArea, OverGirderArea, OverZhuArea1,
                                                OverMTJGirderArea, OverJCLArea, col3DCheckId,
                                                OverMCDArea, poleInterElem.colInterYZB, YZBView)

            Dim colOverBoard As New List(Of OverObjClass)
            Dim OverBoardArea As Double = 0
            Dim OverBoardView As Double = 0
            Dim OverStairsLandingArea As Double = 0
            Dim OverLJYArea As Double = 0
            Dim OverTWallArea As Double = 0
            ' Fills the board, stairs-landing, LJY, T-wall and RFQ girder totals.
            ' mbGirderCondition and the material info in uscolLJCParam are used only by this call.
            GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, poleInterElem.colInterBoard, colOverGirder,
                                                poleInterElem.listInterRFQGirder, poleInterElem.colInterStairsLanding,
                                                False, False, isExcuteCGMoudleCalcFortype, CGCondition, olistOverObj, uscolLJCParam, colOverBoard,
                                                OverBoardArea, OverBoardView, OverRFQGirderArea, OverStairsLandingArea,
                                                OverLJYArea, OverTWallArea, col3DCheckId)


            ' There are fourteen terms, each divided by 1000 twice to turn square millimetres into
            ' square metres. Example: 250000 appears as 0.25.
            calcResult.formula &= "-" & CTDbl(OverWallArea / 1000 / 1000) & "-" _
                                & CTDbl(OverGirderArea / 1000 / 1000) & "-" _
                                & CTDbl(OverZhuArea1 / 1000 / 1000) & "-" _
                                & CTDbl(YZBView / 1000 / 1000) & "-" _
                                & CTDbl(OverMCDArea / 1000 / 1000) & "-" _
                                & CTDbl(OverMTJGirderArea / 1000 / 1000) & "-" _
                                & CTDbl(OverJCLArea / 1000 / 1000) & "-" _
                                & CTDbl(OverWallPoleArea / 1000 / 1000) & "-" _
                                & CTDbl(OverBoardView / 1000 / 1000) & "-" _
                                & CTDbl(OverRFQGirderArea / 1000 / 1000) & "-" _
                                & CTDbl(OverLJYArea / 1000 / 1000) & "-" _
                                & CTDbl(OverBoardArea / 1000 / 1000) & "-" _
                                & CTDbl(OverStairsLandingArea / 1000 / 1000) & "-" _
                                & CTDbl(OverTWallArea / 1000 / 1000)

            ' Subtracts the same fourteen values as the formula, in a different order; a new
            ' deduction must go in both lists.
            calcResult.result -= (OverWallArea + OverGirderArea + OverZhuArea1 + YZBView + OverMCDArea + OverMTJGirderArea + OverJCLArea + OverWallPoleArea + OverBoardView + OverLJYArea + OverBoardArea + OverStairsLandingArea + OverTWallArea + OverRFQGirderArea) / 1000 / 1000
        End If

        ' In split mode the whole expression is bracketed and multiplied by the floor count. If
        ' ZJCCondition was not positive, AddFloorAmount is still 0 and the result becomes zero.
        If CGSplitmode = oneAreaName Then
            calcResult.formula = "(" & calcResult.formula & ")*" & AddFloorAmount
            calcResult.result *= AddFloorAmount
        End If
        ' Uses the original face array rather than the cut one, together with col3DCheckId after
        ' all deduction helpers have been given it.
        GetDedectionsCheckContent(curFaceArr, col3DCheckId, CurType, calcItem, calcResult)
    End Sub

    ''' <summary>
    ''' 浇筑
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <param name="curSolid"></param>
    ''' <param name="curFaceArr"></param>
    ''' <param name="cgHeight"></param>
    ''' <param name="mbGirderCondition"></param>
    ''' <param name="CGAddFloormode"></param>
    ''' <param name="CGSplitmode"></param>
    ''' <param name="CGAreamode">浇筑按高度</param>
    ''' <param name="poleInterElem"></param>
    ''' <param name="uscolLJCParam">模板和零件的材料信息</param>
    ''' <param name="calcItem"></param>
    ''' <param name="calcResult"></param>
    ''' <param name="characteristic"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.[NoInlining])>
    Private Sub CalcPoleCGModule1(ByVal elem As Element, ByVal curSolid As Solid, ByVal curFaceArr As FaceArray,
                                   ByVal isKQPole As Boolean, ByVal isSubSpecialCpt As Boolean, ByVal cgHeight As Double,
                                   ByVal mbGirderCondition As Double, ByVal CGAddFloormode As String, ByVal CGSplitmode As String, ByVal CGAreamode As String,
                                   ByVal poleInterElem As PoleAreaInterElem, ByVal uscolLJCParam As Collection,
                                   ByVal calcItem As String,
                                   ByRef calcResult As CalcResult, ByVal characteristic As String)

        ' Unlike in CalcPoleCGModule, this collection is local and created on each call, so the
        ' caller never sees it.
        Dim col3DCheckId As New Collection

        Dim compareHeight As Double = 0
        Dim isExcuteCGMoudleCalcFortype As Boolean = False
        '浇筑是否按照长度计算
        If CGAreamode = oneSpaceName Then
            compareHeight = 0
            isExcuteCGMoudleCalcFortype = False
        Else
            ' Reads the shared PubModule.CGCondition before GetJLCGZJCCondition runs further down,
            ' so the compare height uses the value held on entry.
            compareHeight = PubModule.CGCondition
            isExcuteCGMoudleCalcFortype = True
        End If

        Dim poleCGHeight As Integer = upheight - zcDownHeight
        '(获取地下净高)
        '实体所包含的数据量太大，一地下有些特例获取的结果不正确，地下找另一种获数据，却记录数据

        If IsHaveCTDownPiller(m_doc, m_app, curEle) = True Then
            Dim upLimitHeight As Integer = 0
            Dim downLimitHeight As Integer = 0
            GetPoleAbsoluteUDHeight(m_doc, curEle, upLimitHeight, downLimitHeight)
            poleCGHeight = upLimitHeight - downLimitHeight
        End If
        ' Caps the height at cgHeight, the pour height passed in. Example: 4500 with cgHeight 3000
        ' becomes 3000. Storing the Double in this Integer rounds it to a whole number.
        If poleCGHeight > cgHeight Then
            poleCGHeight = cgHeight
        End If

        If isPoleAmountByHeight = True Then
            calcResult.remark &= "高度用总长" & CTDbl(zcHeight) & "代入计算，"

        End If

        calcResult.formula &= "(" & CTDbl(poleCGHeight / 1000) & "-" & CTDbl(compareHeight / 1000) & ")"

        calcResult.result *= ((poleCGHeight - compareHeight) / 1000)


        '处理浇筑相关的计算和信息

        GetJLCGZJCCondition(PubModule.JLCGConditions, PubModule.JLZJCConditions, zcHeight, PubModule.CGCondition, PubModule.ZJCCondition)
        '得到最终的第一个异形增加层数
        Dim AddFloorAmount As Integer = 0
        ' GetJLCGZJCCondition was given the PubModule fields themselves, so whatever it writes is
        ' shared state, not local. ZJCCondition is read back from there.
        If PubModule.ZJCCondition > 0 Then

            ' The floor count uses the smaller of zcHeight and cgHeight, matching the capped
            ' height. Example: 4500 and 3000 pass 3000.
            calcResult.remark &= GetAddfloor(If(zcHeight > cgHeight, cgHeight, zcHeight), PubModule.CGCondition, PubModule.ZJCCondition, CGAddFloormode, AddFloorAmount) & "，"
            calcResult.characteristic = characteristic & "(" & AddFloorAmount & "层)，"

        End If

        '20190228不是特例，用计算模型的端头方式计算净面积(iscutwithhalfspace)，先传特例构件的实体，处理特例构件自己的计算
        If isSubSpecialCpt = True OrElse isGenericModel = True Then

            Dim curCGSolid As Solid
            Dim CurCGFaceArr As FaceArray

            ' The normal points down, so the cut keeps only the part below the pole bottom plus
            ' cgHeight. This cut always happens for special or generic components.
            Dim curPlaneDraw As Plane = NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, (zcDownHeight + cgHeight) / 304.8))

            curCGSolid = BooleanOperationsUtils.CutWithHalfSpace(curSolid, curPlaneDraw)
            CurCGFaceArr = GetPoleMoudle(curCGSolid)


            '分段浇筑（其实是普通砖混计算模型的需求），截取其中一段
            If CGAreamode = oneAreaName Then
                ' The second cut keeps the part above the pole bottom plus CGCondition, leaving a
                ' band. Example: zcDownHeight 0, CGCondition 1200 and cgHeight 3000 keep about
                ' 3.94 ft to 9.84 ft.
                Dim m_curPlaneWithoutCG As Plane = NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                curCGSolid = BooleanOperationsUtils.CutWithHalfSpace(curCGSolid, m_curPlaneWithoutCG)
                CurCGFaceArr = GetPoleMoudle(curCGSolid)

            End If
            '子构件或者通用构件计算
            Dim poleSubArea As PoleModuleInfo = GetPoleSubArea(curCGSolid, CurCGFaceArr, isKQPole, poleInterElem, col3DCheckId, calcItem)

            ' These are the same 24 deductions as in the first variant. The text lists YZB before
            ' YZNEQ, but the subtracted sum covers the same terms.
            calcResult.formula &= "-" & CTDbl(poleSubArea.InterYZZModule) & "-" & CTDbl(poleSubArea.InterYZLModule) & "-" & CTDbl(poleSubArea.InterYZQModule) & "-" & CTDbl(poleSubArea.InterYZBModule) & "-" & CTDbl(poleSubArea.InterYZNEQModule) & "-" & CTDbl(poleSubArea.InterYZYTBModule) & "-" & CTDbl(poleSubArea.InterYZKTBModule) & "-" & CTDbl(poleSubArea.InterYZLTModule) & "-" & CTDbl(poleSubArea.InterMTJModule) & "-" & CTDbl(poleSubArea.InterDLJCModule) & "-" & CTDbl(poleSubArea.InterZDModule) & "-" & CTDbl(poleSubArea.InterJSJModule) & "-" & CTDbl(poleSubArea.InterJCLModule) & "-" & CTDbl(poleSubArea.InterTXJCModule) & "-" & CTDbl(poleSubArea.InterSBJCModule) & "-" & CTDbl(poleSubArea.InterZMModule) & "-" & CTDbl(poleSubArea.InterPoleModule) & "-" & CTDbl(poleSubArea.InterTWallModule) & "-" & CTDbl(poleSubArea.InterGirderModule) & "-" & CTDbl(poleSubArea.InterRFQGirderModule) & "-" & CTDbl(poleSubArea.InterBoardModule) & "-" & CTDbl(poleSubArea.InterStairsLandingModule) & "-" & CTDbl(poleSubArea.InterMCDModule) & "-" & CTDbl(poleSubArea.InterLJYModule)
            calcResult.result -= (poleSubArea.InterYZZModule + poleSubArea.InterYZLModule + poleSubArea.InterYZQModule + poleSubArea.InterYZNEQModule + poleSubArea.InterYZBModule + poleSubArea.InterYZYTBModule + poleSubArea.InterYZKTBModule + poleSubArea.InterYZLTModule + poleSubArea.InterMTJModule + poleSubArea.InterDLJCModule + poleSubArea.InterZDModule + poleSubArea.InterJSJModule + poleSubArea.InterJCLModule + poleSubArea.InterTXJCModule + poleSubArea.InterSBJCModule + poleSubArea.InterZMModule + poleSubArea.InterPoleModule + poleSubArea.InterTWallModule + poleSubArea.InterGirderModule + poleSubArea.InterRFQGirderModule + poleSubArea.InterBoardModule + poleSubArea.InterStairsLandingModule + poleSubArea.InterMCDModule + poleSubArea.InterLJYModule)
        Else


            '计算地下要扣减的圈、板等
            Dim colOverGirder As Collection = Nothing
            AddTwoCollection(poleInterElem.colInterGirder, poleInterElem.colInterJCL, colOverGirder)

            Dim olistOverObj As List(Of OverObjClass) = Nothing

            Dim OverWallArea As Double = 0
            Dim OverGirderArea As Double = 0
            Dim OverZhuArea1 As Double = 0
            Dim YZBView As Double = 0
            Dim OverMCDArea As Double = 0
            Dim OverMTJGirderArea As Double = 0
            Dim OverJCLArea As Double = 0
            Dim OverWallPoleArea As Double
            ' Besides the first variant's arguments, this call also receives cgHeight after
            ' PubModule.CGCondition.
            OverWallPoleArea = GetPoleModuleOverWallPoleArea(curEle, poleInterElem.colInterYZZ,
                                                poleInterElem.colInterYZL, poleInterElem.colInterYZQ, poleInterElem.colInterTWall,
                                                poleInterElem.colInterPole, poleInterElem.listInterRFQPole,
                                                Nothing, False, False, Nothing, isExcuteCGMoudleCalcFortype, PubModule.CGCondition, cgHeight, olistOverObj, OverWallArea, OverGirderArea, OverZhuArea1,
                                                OverMTJGirderArea, OverJCLArea, col3DCheckId, OverMCDArea, poleInterElem.colInterYZB, YZBView)

            Dim colOverBoard As New List(Of OverObjClass)
            Dim OverBoardArea As Double = 0
            Dim OverBoardView As Double = 0
            Dim OverStairsLandingArea As Double = 0
            Dim OverLJYArea As Double = 0
            Dim OverTWallArea As Double = 0
            Dim OverRFQGirderArea As Double = 0
            ' Also receives cgHeight. The totals it fills are converted and subtracted exactly as
            ' in CalcPoleCGModule.
            GetPoleModuleOverGirderAndBoardArea(curEle, mbGirderCondition, poleInterElem.colInterBoard, colOverGirder,
                                                poleInterElem.listInterRFQGirder, poleInterElem.colInterStairsLanding,
                                                False, False, isExcuteCGMoudleCalcFortype, PubModule.CGCondition, cgHeight, olistOverObj, uscolLJCParam, colOverBoard,
                                                OverBoardArea, OverBoardView, OverRFQGirderArea, OverStairsLandingArea,
                                                OverLJYArea, OverTWallArea, col3DCheckId)

            calcResult.formula &= "-" & CTDbl(OverWallArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverGirderArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverZhuArea1 / 1000 / 1000) _
                                                        & "-" & CTDbl(YZBView / 1000 / 1000) _
                                                        & "-" & CTDbl(OverMCDArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverMTJGirderArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverJCLArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverWallPoleArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverBoardView / 1000 / 1000) _
                                                        & "-" & CTDbl(OverRFQGirderArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverLJYArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverBoardArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverStairsLandingArea / 1000 / 1000) _
                                                        & "-" & CTDbl(OverTWallArea / 1000 / 1000)
            calcResult.result -= (OverWallArea + OverGirderArea + OverZhuArea1 + YZBView + OverMCDArea + OverMTJGirderArea + OverJCLArea + OverWallPoleArea + OverBoardView + OverLJYArea + OverBoardArea + OverStairsLandingArea + OverTWallArea + OverRFQGirderArea) / 1000 / 1000
        End If

        ' AddFloorAmount stays 0 unless PubModule.ZJCCondition was positive, in which case the
        ' result becomes zero.
        If CGSplitmode = oneAreaName Then
            calcResult.formula = "(" & calcResult.formula & ")*" & AddFloorAmount
            calcResult.result *= AddFloorAmount
        End If
        ' The locally created col3DCheckId ends here, paired with the uncut face array.
        GetDedectionsCheckContent(curFaceArr, col3DCheckId, CurType, calcItem, calcResult)
    End Sub

End Class
