' Computes the concrete volume of one pole element for a quantity takeoff and writes two things
' into calcResult: a readable formula and a numeric value in cubic metres. The method first turns
' the rule list into a PoleVolInterElem, which holds the related element collections whose volume
' is deducted. While doing so it records in isNormal whether any intersection-filtered collection
' found elements. It then picks one of three calculations: the solid's own volume when IsUD is
' false, area times height when isNormal or isGenericModel holds, and otherwise a custom-region
' path through GetPoleWallVolume and GetPoleBoardAverPly. The same colDeduction is handed to the
' chosen volume routines and afterwards to GetDedectionsCheckContent.
Imports CADLib.Models
Imports CPTCalc.ComponentService
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.GraphicsMath
Imports CADLib
Imports CptLib
Imports GraphicsMathLib
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports CPTCalc.CalcServer.RubPoleCalc

Partial Public Class PoleClass
    Inherits BaseGraphy
    '柱圈梁
    Private Sub CalcQZPolyVol(ByVal elem As Element, ByVal cursolid As Solid, ByVal area As Double, ByVal zcHeight As Double _
                           , ByVal arrRule As ArrayList, ByVal curXGAreaObj As GraphicsBlock, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' interElem gathers, per deduction rule, the related elements whose volumes the volume
        ' routines below take out of the pole.
        Dim interElem As New PoleVolInterElem '相关构件
        ' Stays Nothing unless the XG rule is present, and only the custom-region branch reads it.
        Dim realPoleXGObj As GraphicsBlock = Nothing
        ' Stays 0 when no custom region exists, so the last branch then uses the full area.
        Dim curXGArea As Double = 0
        ' isNormal only matters when IsUD is true. There it selects the area-times-height branch
        ' over the custom-region branch.
        Dim isNormal As Boolean = False
        ' Passed to GetPoleSubVol in the first two branches.
        Dim isExistXG As Boolean = False
        ' Created empty here and shared by every volume routine called below, then read by
        ' GetDedectionsCheckContent.
        Dim colDeduction As New Collection
        '1、相关构件
        If Not IsNothing(arrRule) AndAlso arrRule.Count > 0 Then
            ' The XG rule keeps the passed custom-region object for the last branch and also
            ' filters the XG elements that intersect the pole.
            If arrRule.Contains(conForXG) Then
                isExistXG = True
                realPoleXGObj = curXGAreaObj
                interElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                ' A non-standard XG setting makes the case normal even when no XG element
                ' intersects.
                If isNotStanderXG OrElse (Not IsNothing(interElem.colInterXG) AndAlso interElem.colInterXG.Count > 0) Then isNormal = True
            End If
            If arrRule.Contains(conForZM) Then
                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not IsNothing(interElem.colInterZM) AndAlso interElem.colInterZM.Count > 0 Then isNormal = True
            End If
            ' The floor collection is taken whole rather than filtered by intersection, and it
            ' never sets isNormal.
            If arrRule.Contains(conATYXQ) Then '按图元相交确定
                interElem.colInterBoard = colFloor
            End If
            If arrRule.Contains(conMTJVol) Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not IsNothing(interElem.colInterMTJ) AndAlso interElem.colInterMTJ.Count > 0 Then isNormal = True
            End If
            ' Either of the two DLJC rule names enables the same intersection filter.
            If arrRule.Contains(conDLJCVol) OrElse arrRule.Contains(conDLJCVolByCLTZ) Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not IsNothing(interElem.colInterDLJC) AndAlso interElem.colInterDLJC.Count > 0 Then isNormal = True
            End If
            If arrRule.Contains(conZD) Then
                interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not IsNothing(interElem.colInterZD) AndAlso interElem.colInterZD.Count > 0 Then isNormal = True
            End If
            If arrRule.Contains(conJSJVol) Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True)
                If Not IsNothing(interElem.colInterJSJ) AndAlso interElem.colInterJSJ.Count > 0 Then isNormal = True
            End If
            If arrRule.Contains(conJCLVol) Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not IsNothing(interElem.colInterJCL) AndAlso interElem.colInterJCL.Count > 0 Then isNormal = True
            End If
            ' As with DLJC, two rule names share one TXJC filter.
            If arrRule.Contains(conTXJCVol) OrElse arrRule.Contains(conTXJCVolByCLTZ) Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If Not IsNothing(interElem.colInterTXJC) AndAlso interElem.colInterTXJC.Count > 0 Then isNormal = True
            End If
            If arrRule.Contains(conSBJCVol) Then '设备基础
                interElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If Not IsNothing(interElem.colInterSBJC) AndAlso interElem.colInterSBJC.Count > 0 Then isNormal = True
            End If
            ' The pole, YZZ, YZL and YZB collections are assigned whole from class fields, and
            ' none of them changes isNormal.
            If arrRule.Contains(tagConRe_KQPole) Then
                interElem.colInterPole = colKQPole1
            End If
            If arrRule.Contains(conStyJGZ) Then '钢骨砼柱
                interElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(conGGTL) Then  '钢骨砼梁
                interElem.colInterYZL = colYZL
            End If
            ' This rule and conGGTOther both write into colInterYZQ through CopyCollection, while
            ' the neighbouring rules assign their collections directly.
            If arrRule.Contains(conGGTQ) Then '钢骨砼墙
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(conGGTOther) Then '钢骨砼墙边绕
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(conGGTB) Then  '钢骨砼板
                interElem.colInterYZB = colYZB
            End If
            ' Unlike the earlier steel-concrete rules, this one and the two that follow set
            ' isNormal when their collection has items.
            If arrRule.Contains(conStyGGTQJTB) Then '钢骨砼圆台板
                interElem.colInterYZYTB = colYZYTB
                If Not IsNothing(interElem.colInterYZYTB) AndAlso interElem.colInterYZYTB.Count > 0 Then isNormal = True
            End If
            If arrRule.Contains(conStyGGTQBghkgX) Then '钢骨砼空心板
                interElem.colInterYZKTB = colYZKTB
                If Not IsNothing(interElem.colInterYZKTB) AndAlso interElem.colInterYZKTB.Count > 0 Then isNormal = True
            End If
            If arrRule.Contains(conStyJGHN) Then  '钢骨混凝土楼梯
                interElem.colInterYZLT = colYZLT
                If Not IsNothing(interElem.colInterYZLT) AndAlso interElem.colInterYZLT.Count > 0 Then isNormal = True
            End If
        End If
        ' Checked before isNormal, so whenever IsUD is false the solid path is used, whatever
        ' rules matched.
        If Not IsUD(PubModule.m_doc, curEle, CurGraphy) Then
            ' Revit gives solid volume in cubic feet, and multiplying by 304.8 three times gives
            ' cubic millimetres. For example, 1 ft³ becomes 28,316,846.592 mm³, which shows as
            ' about 0.0283 m³ after the three divisions by 1000.
            Dim poleVol As Double = cursolid.Volume * 304.8 * 304.8 * 304.8
            ' The returned deduction volumes are scaled by the same 1e9 as poleVol, so they are
            ' treated as cubic millimetres.
            Dim curPoleInfo As PoleVolInfo = GetPoleSubVol(cursolid, isExistXG, interElem, colDeduction, countItem)
            ' Lists the gross volume and then each deduction as a "-" term, in cubic metres, so a
            ' reader can check it against the result set next.
            calcResult.formula = cnGraphic & CTDbl(poleVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & CTDbl(curPoleInfo.InterYZZVol / 1000 / 1000 / 1000) & _
                "-" & msgYZL & CTDbl(curPoleInfo.InterYZLVol / 1000 / 1000 / 1000) & _
                "-" & msgYZQ & CTDbl(curPoleInfo.InterYZQVol / 1000 / 1000 / 1000) & _
                "-" & msgYZNEQ & CTDbl(curPoleInfo.InterYZNEQVol / 1000 / 1000 / 1000) & _
                "-" & msgYZGGT & cnInter & CTDbl(curPoleInfo.InterYZBVol / 1000 / 1000 / 1000) & _
                "-" & msgYZYTB & cnInter & CTDbl(curPoleInfo.InterYZYTBVol / 1000 / 1000 / 1000) & _
                "-" & msgYZKTB & cnInter & CTDbl(curPoleInfo.InterYZKTBVol / 1000 / 1000 / 1000) & _
                "-" & msgYZLT & cnInter & CTDbl(curPoleInfo.InterYZLTVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conXG & CTDbl(curPoleInfo.InterXGVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conMTJ & CTDbl(curPoleInfo.InterMTJVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conDLJC & CTDbl(curPoleInfo.InterDLJCVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conZD & CTDbl(curPoleInfo.InterZDVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conJsj & CTDbl(curPoleInfo.InterJSJVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conJCL & CTDbl(curPoleInfo.InterJCLVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conTXJC & CTDbl(curPoleInfo.InterTXJCVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conYZ & CTDbl(curPoleInfo.InterSBJCVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & cnColumn & CTDbl(curPoleInfo.InterZMVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & cnColumnPole & CTDbl(curPoleInfo.InterPoleVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & cnJCWall & CTDbl(curPoleInfo.InterTWallVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & cnGirder & CTDbl(curPoleInfo.InterGirderVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conZH & CTDbl(curPoleInfo.InterRFQGirderVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conBoard & CTDbl(curPoleInfo.InterBoardVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conCXG & CTDbl(curPoleInfo.InterMCDVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & conQL & CTDbl(curPoleInfo.InterQLVol / 1000 / 1000 / 1000)
            ' Gross volume less the sum of every deduction, in cubic metres. Each deduction shown
            ' in the formula appears once here, so a new deduction must be added in both places.
            calcResult.result = poleVol / 1000 / 1000 / 1000 - (curPoleInfo.InterYZZVol + curPoleInfo.InterYZLVol + curPoleInfo.InterYZQVol _
                                            + curPoleInfo.InterYZNEQVol + curPoleInfo.InterYZBVol + curPoleInfo.InterYZYTBVol + curPoleInfo.InterYZKTBVol + curPoleInfo.InterYZLTVol + curPoleInfo.InterXGVol + curPoleInfo.InterMTJVol + curPoleInfo.InterDLJCVol _
                                 + curPoleInfo.InterZDVol + curPoleInfo.InterJSJVol + curPoleInfo.InterJCLVol + curPoleInfo.InterTXJCVol + curPoleInfo.InterSBJCVol + curPoleInfo.InterZMVol _
                                 + curPoleInfo.InterPoleVol + curPoleInfo.InterTWallVol + curPoleInfo.InterGirderVol + curPoleInfo.InterBoardVol + curPoleInfo.InterMCDVol + curPoleInfo.InterRFQGirderVol + curPoleInfo.InterQLVol) / 1000 / 1000 / 1000
        ElseIf isNormal OrElse isGenericModel Then
            ' Uses the same deductions as the solid path, but the gross volume comes from area and
            ' height instead of the solid.
            Dim curPoleInfo As PoleVolInfo = GetPoleSubVol(cursolid, isExistXG, interElem, colDeduction, countItem)
            ' Area is shown in square metres and height in metres; for example, 160000 mm² and
            ' 3000 mm appear as 0.16 and 3.
            calcResult.formula = cnPolyline & CTDbl(area / 1000 / 1000) & cnMulti & _
                                     CTDbl(height / 1000) & _
                                  "-" & cnInter & CTDbl(curPoleInfo.InterYZZVol / 1000 / 1000 / 1000) & _
                                  "-" & msgYZL & CTDbl(curPoleInfo.InterYZLVol / 1000 / 1000 / 1000) & _
                                  "-" & msgYZQ & CTDbl(curPoleInfo.InterYZQVol / 1000 / 1000 / 1000) & _
                                   "-" & msgYZNEQ & CTDbl(curPoleInfo.InterYZNEQVol / 1000 / 1000 / 1000) & _
                                  "-" & msgYZGGT & cnInter & CTDbl(curPoleInfo.InterYZBVol / 1000 / 1000 / 1000) & _
                                  "-" & msgYZYTB & cnInter & CTDbl(curPoleInfo.InterYZYTBVol / 1000 / 1000 / 1000) & _
                                  "-" & msgYZKTB & cnInter & CTDbl(curPoleInfo.InterYZKTBVol / 1000 / 1000 / 1000) & _
                                  "-" & msgYZLT & cnInter & CTDbl(curPoleInfo.InterYZLTVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conXG & CTDbl(curPoleInfo.InterXGVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conMTJ & CTDbl(curPoleInfo.InterMTJVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conDLJC & CTDbl(curPoleInfo.InterDLJCVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conZD & CTDbl(curPoleInfo.InterZDVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conJsj & CTDbl(curPoleInfo.InterJSJVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conJCL & CTDbl(curPoleInfo.InterJCLVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conTXJC & CTDbl(curPoleInfo.InterTXJCVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conYZ & CTDbl(curPoleInfo.InterSBJCVol / 1000 / 1000 / 1000) & _
                                  "-" & cnInter & cnColumn & CTDbl(curPoleInfo.InterZMVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & cnColumnPole & CTDbl(curPoleInfo.InterPoleVol / 1000 / 1000 / 1000) & _
                                  "-" & cnInter & cnJCWall & CTDbl(curPoleInfo.InterTWallVol / 1000 / 1000 / 1000) & _
                                  "-" & cnInter & cnGirder & CTDbl(curPoleInfo.InterGirderVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conZH & CTDbl(curPoleInfo.InterRFQGirderVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conBoard & CTDbl(curPoleInfo.InterBoardVol / 1000 / 1000 / 1000) & _
                                   "-" & cnInter & conCXG & CTDbl(curPoleInfo.InterMCDVol / 1000 / 1000 / 1000) & _
                                "-" & cnInter & conQL & CTDbl(curPoleInfo.InterQLVol / 1000 / 1000 / 1000)
            ' For example, 160000 mm² times 3000 mm is 480,000,000 mm³, which is 0.48 m³ before
            ' the deductions are taken off.
            calcResult.result = area * height / 1000 / 1000 / 1000 - (curPoleInfo.InterYZZVol + curPoleInfo.InterYZLVol + curPoleInfo.InterYZQVol _
                                                  + curPoleInfo.InterYZNEQVol + curPoleInfo.InterYZBVol + curPoleInfo.InterYZYTBVol + curPoleInfo.InterYZKTBVol + curPoleInfo.InterYZLTVol + curPoleInfo.InterXGVol + curPoleInfo.InterMTJVol + curPoleInfo.InterDLJCVol + curPoleInfo.InterZDVol + curPoleInfo.InterJSJVol + curPoleInfo.InterJCLVol _
                                 + curPoleInfo.InterTXJCVol + curPoleInfo.InterSBJCVol + curPoleInfo.InterZMVol + curPoleInfo.InterPoleVol + curPoleInfo.InterTWallVol + curPoleInfo.InterGirderVol + curPoleInfo.InterBoardVol + curPoleInfo.InterMCDVol + curPoleInfo.InterRFQGirderVol + curPoleInfo.InterQLVol) / 1000 / 1000 / 1000
        Else
            ' Carries the custom region, if any, together with its up and down heights and the
            ' pole id, into both the wall routine and the board routine.
            Dim lstPoleOverInfo As New List(Of OverObjClass)
            Dim girderVol, boardVol, qlVol As Double
            '用户自定义相关
            If Not IsNothing(realPoleXGObj) Then '自定义区域
                ' upheight and downHeight are class fields here, not parameters of this method.
                Dim lstPoleXGInfo As New OverObjClass With {.obj = realPoleXGObj, .upHeight = upheight, .downHeight = downHeight, .id = curEle.Id.IntegerValue}
                lstPoleOverInfo.Add(lstPoleXGInfo)
                ' This area is taken off the pole area before multiplying by height in the result.
                curXGArea = realPoleXGObj.CalcArea()
            End If
            ' These start at zero and are passed, along with qlVol and girderVol, to
            ' GetPoleWallVolume. Whatever values they hold after the call feed the formula and the
            ' result.
            Dim poleXGVol As Double = 0 '去除相关体积
            Dim zmVol As Double = 0
            ' Holds the opening volume for a slab-hung beam.
            Dim poleBghkVol As Double = 0 '板挂梁洞口体积
            girderVol = 0
            qlVol = 0
            '柱墙
            GetPoleWallVolume(curEle, CurGraphy, interElem.colInterYZZ, interElem.colInterYZL, interElem.colInterYZQ, Nothing, Nothing _
                              , False, 0, lstPoleOverInfo, poleXGVol, zmVol, poleBghkVol, 0, 0, colDeduction, qlVol, interElem.colInterYZB, girderVol)
            ' Passed to GetPoleBoardAverPly, but it is not read again in this method.
            Dim boardArea As Double = 0
            '板
            boardVol = GetPoleBoardAverPly(curEle, CurGraphy, interElem.colInterBoard, Nothing, Nothing, lstPoleOverInfo _
                                           , False, PubModule.CGCondition, boardArea _
                                           , 0, 0, 0, colDeduction)
            ' The board figure is shown divided by 1000 only, because it is taken off the height
            ' as a length rather than deducted as a volume.
            calcResult.formula = cnPolyline & CTDbl(area / 1000 / 1000) & _
                "-" & cnInter & conXG & CTDbl(curXGArea / 1000 / 1000) & _
                cnMulti & CTDbl(height / 1000) & _
                "-" & cnInter & cnJCWall & CTDbl(boardVol / 1000) & _
                "-" & conXG & CTDbl(poleXGVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & cnColumn & CTDbl(zmVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & cnGirder & CTDbl(poleBghkVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & cnColumn & CTDbl(girderVol / 1000 / 1000 / 1000) & _
                "-" & cnInter & msgYZB & CTDbl(qlVol / 1000 / 1000 / 1000)
            ' Net area times the height reduced by the board figure, minus the remaining
            ' deductions. For example, (160000 - 40000) * (3000 - 120) is 345,600,000 mm³, or
            ' 0.3456 m³ before the other subtractions.
            calcResult.result = ((area - curXGArea) * (height - boardVol) - poleXGVol - zmVol - qlVol - poleBghkVol - girderVol) / 1000 / 1000 / 1000
        End If
        ' Runs after whichever branch was taken, so it sees everything the chosen volume routines
        ' put into colDeduction for this element and countItem.
        GetDedectionsCheckContent(curEle, colDeduction, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
