' Computes one formwork-related quantity for a polygon-shaped girder (curEle) and writes it into
' calcResult. The rule list arrRule decides which neighbouring-element collections go into a
' GirderModuleInterElem and which wall-related flags are set. Both are handed first to
' GetPolygonGirderIntersectMouldArea1 and then to CalcGirderMould, so each rule affects both
' steps. If the area routine reports a 3D case, mould and lowest-face values are recomputed from
' the girder solid. The result is an area, or a section length times the girder length, optionally
' scaled by an added-floor count.
#Region "Importation"
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation
Imports Microsoft.VisualBasic
Imports CptLib
#End Region

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' mouldArea, mouldLen, lowestArea and lowestLen are ByVal, so the 3D recomputation below
    ''' updates only these locals and never the caller's values.
    ''' </summary>
    Private Sub CalcPolygonGirderCGModule(ByVal mouldFace As Collection, ByVal dtface As Collection, ByVal listSideFace As List(Of Face), ByVal lowestFace As Face, girderLength As Double, sideArea As Double, mouldArea As Double, mouldLen As Double, lowestLen As Double, lowestArea As Double, xs As Double, CGdownCondition As Double, CGupCondition As Double, arrRule As ArrayList, CGAddFloormode As String, CGSplitmode As String, calcItem As String, ByRef calcResult As CalcResult, characteristic As String, zcHeight As Double, Optional isLL As Boolean = False)
        Dim collInterElem As New GirderModuleInterElem
        Dim clTwoMouldSide As New Collection
        ' When this is True, the lowest face is kept in the total; otherwise lowestArea and
        ' lowestLen are subtracted further down.
        Dim isLJDdtm As Boolean = isLL
        Dim isYX, isTW, isHJD, isJCL, isTYTG As Boolean
        ' These copies are taken before any 3D recomputation, so later changes to mouldArea or
        ' mouldLen do not reach tmldtm or tmllength.
        Dim tmldtm As Double = mouldArea
        Dim tmllength As Double = mouldLen
        Dim dtface1 As New Collection
        Dim dtface2 As New Collection
        ' dtface1 and dtface2 are filled from curEle and colGirder, but they reach collInterElem
        ' only when one of three rules assigns them.
        GetMouldIntersect(curEle, colGirder, dtface1, dtface2)
        ' With a null or empty rule list, no collection is assigned and every flag stays False, so
        ' the area routine receives an empty GirderModuleInterElem.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ModelColumnMouldCGString) Then
                ' Here the whole class-level collection is passed on, whereas several rules below
                ' pass only the elements that FilterIntersectElement keeps as intersecting curEle.
                collInterElem.colInterPole = colKQZ
                Dim xlcount As Double = 0
                For Each elem As Element In colKQZ
                    If TypeOf elem Is FamilyInstance AndAlso CType(elem, FamilyInstance).IsSlantedColumn Then
                        xlcount += 1
                    End If
                Next
            End If
            If arrRule.Contains(GirderMBJianyingziString) Then
                ' FilterIntersectElement can return Nothing, which is why each filtered collection
                ' is null-checked before its Count is read.
                collInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                Dim lenght As Double
                If collInterElem.colInterZM IsNot Nothing Then
                    lenght = collInterElem.colInterZM.Count
                End If
            End If

            If arrRule.Contains(GirderMBLouTiString) Then
                collInterElem.colInterStairs = colStairs
                Dim lenght As Double
                If collInterElem.colInterStairs IsNot Nothing Then
                    lenght = collInterElem.colInterStairs.Count
                End If
            End If
            If arrRule.Contains(GirderMBTJB_String) Then
                collInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                Dim lenght As Double
                If collInterElem.colInterMTJ IsNot Nothing Then
                    lenght = collInterElem.colInterMTJ.Count
                End If
            End If
            If arrRule.Contains(GirderMBDaoLanString) OrElse arrRule.Contains(GirderMBDaoLanGanString) Then
                collInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                Dim lenght As Double
                If collInterElem.colInterDLJC IsNot Nothing Then
                    lenght = collInterElem.colInterDLJC.Count
                End If
            End If
            If arrRule.Contains(GirderMBJiaoShaString) Then
                collInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                Dim lenght As Double
                If collInterElem.colInterJSJ IsNot Nothing Then
                    lenght = collInterElem.colInterJSJ.Count
                End If
            End If
            If arrRule.Contains(GirderMBJiaChengLiangString) Then
                collInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                Dim lenght As Double
                If collInterElem.colInterJCL IsNot Nothing Then
                    lenght = collInterElem.colInterJCL.Count
                End If
            End If
            If arrRule.Contains(GirderMBTianXubanString) OrElse arrRule.Contains(GirderMBTianXubanGanString) Then
                collInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                Dim lenght As Double
                If collInterElem.colInterTXJC IsNot Nothing Then
                    lenght = collInterElem.colInterTXJC.Count
                End If
            End If
            If arrRule.Contains(GirderMBSBJCString) Then
                collInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                Dim lenght As Double
                If collInterElem.colInterSBJC IsNot Nothing Then
                    lenght = collInterElem.colInterSBJC.Count
                End If
            End If

            ' Four rules assign the same colTwall to colInterTWall; they differ only in which flag
            ' they set (isTW, isHJD, isJCL or isTYTG), and several can be active together.
            If arrRule.Contains(GirderMBQiangString) Then
                collInterElem.colInterTWall = colTwall
                isTW = True
            End If
            If arrRule.Contains(KPGirderWallSwitchRuleString) OrElse arrRule.Contains(CPGirderWallSwitchRuleString) Then
                collInterElem.colInterTWall = colTwall
                isHJD = True
            End If
            If arrRule.Contains(GirderMBMiangangString) Then
                collInterElem.colInterTWall = colTwall
                isJCL = True
            End If
            If arrRule.Contains(ModelGirderCPTYGBKString) Then
                collInterElem.colInterTWall = colTwall
                isTYTG = True
            End If
            '模板计算
            If arrRule.Contains(GirderMouldString) Then
                collInterElem.colInterGirder1 = dtface1
                collInterElem.colInterGirder2 = dtface2
            End If
            If arrRule.Contains(GirderMouldString1) Then
                collInterElem.colInterBoard = colFloor
            End If

            If arrRule.Contains(GirderMouldString8) Then
                collInterElem.colInterHJD = colHJD
            End If
            If arrRule.Contains(KPWallProofingString) Then
                collInterElem.colInterTYTG = colTYTG
            End If
            ' This rule turns the lowest-face subtraction off even when isLL was passed as False.
            If arrRule.Contains(GirderTopSpaceString) Then
                isLJDdtm = True
            End If
            If arrRule.Contains(GirderTopSpaceString1) Then
                collInterElem.colInterGirder1 = dtface1
                collInterElem.colInterGirder2 = dtface2
            End If
            If arrRule.Contains(GirderMouldString2) Then
                collInterElem.colInterGirder1 = dtface1
                collInterElem.colInterGirder2 = dtface2
            End If
            If arrRule.Contains(GirderMouldString3) Then
                isYX = True
            End If
            If arrRule.Contains(GirderMouldString7) Then
                collInterElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains(GirderMouldString4) Then
                collInterElem.colInterYX = colYX
            End If
            If arrRule.Contains(ModelGirderCPBKFormworkString) Then
                collInterElem.colInterLJY = colLJY
            End If
            If arrRule.Contains(GirderMouldString5) Then
                collInterElem.colInterYP = colYP
            End If
            If arrRule.Contains(StrR70) Then
                collInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(GirderYZL) Then
                collInterElem.colInterYZL = colYZL
            End If
            If arrRule.Contains(GirderYZQ) Then
                ' GirderYZQ and GirderYZNEQ both copy into colInterYZQ, so the two source
                ' collections share one target.
                CopyCollection(colYZQ, collInterElem.colInterYZQ)
            End If
            If arrRule.Contains(GirderYZNEQ) Then
                CopyCollection(colYZNEQ, collInterElem.colInterYZQ)
            End If
            If arrRule.Contains(GirderYZBB) Then
                collInterElem.colInterYZB = colYZB
            End If
            If arrRule.Contains(GirderYZYTZ) Then
                collInterElem.colInterYZYTB = colYZYTB
                Dim lenght As Double
                If collInterElem.colInterYZYTB IsNot Nothing Then
                    lenght = collInterElem.colInterYZYTB.Count
                End If
            End If
            If arrRule.Contains(GirderYZKTZ) Then
                collInterElem.colInterYZKTB = colYZKTB
                Dim lenght As Double
                If collInterElem.colInterYZKTB IsNot Nothing Then
                    lenght = collInterElem.colInterYZKTB.Count
                End If
            End If
            If arrRule.Contains(GirderYZLS) Then
                collInterElem.colInterYZLT = colYZLT
                Dim lenght As Double
                If collInterElem.colInterYZLT IsNot Nothing Then
                    lenght = collInterElem.colInterYZLT.Count
                End If
            End If
        End If
        ' addFloorNum is set only by GetAddfloor; if that call is skipped it stays 0.
        Dim addFloorNum As Integer = 0
        Dim is3D As Boolean = False
        ' is3D is read right after this call, so only this routine can switch on the 3D
        ' recomputation branch.
        GetPolygonGirderIntersectMouldArea1(curEle, isTW, isHJD, isJCL, isTYTG, isYX, mouldFace, dtface, collInterElem, isLJDdtm, lowestFace, 0, clTwoMouldSide, Nothing, is3D)

        ' The 3D branch replaces the mould and lowest-face values with ones measured from the
        ' girder solid.
        If is3D Then
            Dim nollLine As New List(Of Curve)
            Dim listDtPath As New List(Of Curve)
            Dim solid As Solid = CreationClass.CreateGirderSolid(curEle)
            ' Curve-located family instances and walls are measured along their location curve;
            ' every other element goes through a mid-line path or a path-free method.
            If (TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall) AndAlso curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                GetPolygonGirderMBLength2(PubModule.m_app, curEle, mouldLen, 0, mouldArea, mouldFace, lowestFace, lowestLen, lowestArea, dtface)
            Else
                ' Setting IsMouldOfArea forces the area form of the result below, because this
                ' path yields an area and not a section length.
                GetMidLine1(curEle, listDtPath)
                IsMouldOfArea = True
                ' GetPolygonGirderMBLength3 is the fallback when GetMidLine1 finds no path curves.
                If listDtPath.Count > 0 Then
                    Dim listUpPlanarFace As New List(Of Face)
                    GetPolygonGirderMBLength2(curEle, solid, listDtPath, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, listUpPlanarFace, dtface)
                Else
                    Dim listUpPlanarFace As New List(Of Face)
                    GetPolygonGirderMBLength3(curEle, solid, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, listUpPlanarFace)
                End If
            End If
        End If

        ' For example, tmldtm = 2,000,000 and lowestArea = 500,000 give 1,500,000, which becomes
        ' 1.5 after the two divisions by 1000.
        If isLJDdtm = False Then
            tmldtm = tmldtm - lowestArea
            tmllength = tmllength - lowestLen
        End If
        ' Area form: tmldtm is divided by 1000 twice. Length form: tmllength 1800 and girderLength
        ' 6000 give 1.8 × 6 = 10.8.
        If IsCantilevelred OrElse IsMouldOfArea Then
            calcResult.formula = "预埋钢板，悬挑 " & "预埋钢板，结果：" & CTDbl(tmldtm / 1000 / 1000)
            calcResult.result = tmldtm / 1000 / 1000
        Else
            calcResult.formula = "预埋钢板，结果：" & CTDbl(tmllength / 1000) & "($m)×" & CTDbl(girderLength / 1000)
            calcResult.result = tmllength / 1000 * girderLength / 1000
        End If
        ''根据梁高增加的量 计入备注
        If isGirderAmountByHeight AndAlso zcHeight > CGdownCondition Then
            calcResult.remark += "该构件梁高为" & CTDbl(zcHeight) & "，超过500高，需增加一个木模量"
        End If
        ' zcHeight is capped at CGupCondition before CInt rounds it; for example, zcHeight 4200
        ' with CGupCondition 3600 passes 3600. The count returned through addFloorNum also appears
        ' in characteristic.
        If PubModule.ZJCCondition > 0 Then
            calcResult.remark += GetAddfloor(CInt(If(zcHeight > CGupCondition, CGupCondition, zcHeight)), CInt(CGdownCondition), PubModule.ZJCCondition, CGAddFloormode, addFloorNum) & "数量为：" & vbCrLf
            calcResult.characteristic = characteristic & " (层高：" & addFloorNum & ")"
        End If
        ' CalcGirderMould receives the same collections and flags after the formula and result are
        ' set, and it gets calcResult, so it can add to them.
        CalcGirderMould(collInterElem, isTW, isHJD, isJCL, isTYTG, isLJDdtm, isYX, calcItem, calcResult)
        ' In this mode the result is multiplied by addFloorNum; when ZJCCondition is not positive,
        ' addFloorNum is 0 and the result becomes 0.
        If CGSplitmode = "相加" Then
            calcResult.formula = "   " & calcResult.formula & "×" & addFloorNum
            calcResult.result *= addFloorNum
        End If


    End Sub

  
End Class
