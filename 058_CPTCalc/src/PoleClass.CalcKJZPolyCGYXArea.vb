' Works out a pole's cut-out quantity and writes the formula, result, remark and characteristic
' into curResult. The rule names in arrRule decide which neighbouring element collections are
' copied into a PoleAreaInterElem holder. Collections such as colPole and values such as
' CGCondition, zcDownHeight and curEle come from outside the method. For poles that IsUD accepts,
' the work is handed to CalcPoleCGModule1. For other poles, the solid is sliced between two
' heights, the areas of its sloped faces are summed in square metres, and the per-category
' deductions from GetPoleSubArea are subtracted. The net value can then be multiplied by a floor
' count.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Math
Imports CptLib
Imports ElevationLib
Imports RevitLib
Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 计算挖空面积
    ''' </summary>
    Private Sub CalcKJZPolyCGYXArea(elem As Element, cursolid As Solid, curFaceArr As FaceArray, len As Double, zcHeight As Double, arrRule As ArrayList, cgHeight As Double, CGAreaMethod As CalcMethod, CGAddFloorMethod As CalcMethod, CGSplitMethod As CalcMethod,
                                    mbGirderCondition As Double, colLJYParam As Collection, ByRef curResult As CalcResult, countItem As String, characteristic As String)
        ' The holder collects every neighbouring collection that arrRule selects. Both branches
        ' below take their deductions only from it, so a category whose rule name is absent
        ' contributes nothing.
        Dim varPoleAreaInterElem As New PoleAreaInterElem
        Dim interKPole As Collection
        Dim interQPole As Collection
        Dim interGPole As Collection
        ' Set when a selected category that needs bottom handling actually has elements. Only the
        ' CalcPoleCGModule1 branch receives it.
        Dim blnFloor As Boolean = False

        ' Stays Nothing unless the "流槽缘" rule is present. In that case it passes colLJYParam on to
        ' CalcPoleCGModule1.
        Dim colLJYConvert As Collection = Nothing
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("钻孔") Then
                ' These categories go through FilterIntersectElement against curEle. blnFloor
                ' therefore flips only when an element that passes that filter exists, not merely
                ' when the shared collection has items.
                varPoleAreaInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True) '钻孔单独处理
                If varPoleAreaInterElem.colInterZM IsNot Nothing AndAlso varPoleAreaInterElem.colInterZM.Count > 0 Then
                    blnFloor = True
                End If
            End If
            If arrRule.Contains("构造柱") Then
                varPoleAreaInterElem.listInterRFQPole = colRFQPole
                ' interKPole, interGPole and interQPole remain Nothing when their rule is missing,
                ' and AddTwoCollection is then handed Nothing.
                interKPole = colKPole
            End If
            If arrRule.Contains("钢柱") Then
                interGPole = colGPole
            End If
            If arrRule.Contains("砌块柱") Then
                interQPole = colQPole
            End If
            ' Merges the selected column-like collections into colInterPole before the "柱子" check,
            ' so that check can replace the merged result as a whole.
            AddTwoCollection(interKPole, interGPole, varPoleAreaInterElem.colInterPole)
            AddTwoCollection(interQPole, Nothing, varPoleAreaInterElem.colInterPole)
            If arrRule.Contains("柱子") Then '柱子兼容二维转换的构造柱、砌块柱、钢柱、柱帽,不在加上述三个
                ' Assigns colPole outright, which discards whatever the two merges placed in
                ' colInterPole. It also points listInterRFQPole at colRFQPole.
                varPoleAreaInterElem.colInterPole = colPole
                varPoleAreaInterElem.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains("梯梁") Then
                varPoleAreaInterElem.colInterTWall = colTwall
            End If
            ' ArrayList.Contains compares whole entries, so "梁" does not match "梯梁" or "帽梁"; each
            ' rule name must appear in arrRule on its own.
            If arrRule.Contains("梁") Then
                varPoleAreaInterElem.colInterGirder = colGirder
                varPoleAreaInterElem.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains("楼板") Then
                varPoleAreaInterElem.colInterBoard = colFloor
            End If
            If arrRule.Contains("楼梯平台") Then
                varPoleAreaInterElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("马头饺") Then
                varPoleAreaInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True) '马头交单独处理
                If varPoleAreaInterElem.colInterMTJ IsNot Nothing AndAlso varPoleAreaInterElem.colInterMTJ.Count > 0 Then
                    blnFloor = True
                End If
            End If
            ' The DLJC collection here and the TXJC collection below are both driven by the same
            ' pair of names, "土膝角" or "土膝角_角度".
            If arrRule.Contains("土膝角") OrElse arrRule.Contains("土膝角_角度") Then
                varPoleAreaInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True) '地坑单独处理，底部算工程量
                If varPoleAreaInterElem.colInterDLJC IsNot Nothing AndAlso varPoleAreaInterElem.colInterDLJC.Count > 0 Then
                    blnFloor = True
                End If
            End If
            If arrRule.Contains("集水井") Then
                varPoleAreaInterElem.colInterJSJ = FilterIntersectElement(curEle, colJsj, True) '集水井单独处理，底部算工程量
                If varPoleAreaInterElem.colInterJSJ IsNot Nothing AndAlso varPoleAreaInterElem.colInterJSJ.Count > 0 Then
                    blnFloor = True
                End If
            End If
            If arrRule.Contains("角材梁") Then
                varPoleAreaInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True) '角材梁单独处理，底部算工程量
                If varPoleAreaInterElem.colInterJCL IsNot Nothing AndAlso varPoleAreaInterElem.colInterJCL.Count > 0 Then
                    blnFloor = True
                End If
            End If
            If arrRule.Contains("土膝角") OrElse arrRule.Contains("土膝角_角度") Then
                varPoleAreaInterElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True) '土膝角单独处理，底部算工程量
                If varPoleAreaInterElem.colInterTXJC IsNot Nothing AndAlso varPoleAreaInterElem.colInterTXJC.Count > 0 Then
                    blnFloor = True
                End If
            End If
            If arrRule.Contains("设备基础") Then
                varPoleAreaInterElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True) '设备单独处理，底部算工程量
                If varPoleAreaInterElem.colInterSBJC IsNot Nothing AndAlso varPoleAreaInterElem.colInterSBJC.Count > 0 Then
                    blnFloor = True
                End If
            End If
            If arrRule.Contains("槽底搁置") Then
                varPoleAreaInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If varPoleAreaInterElem.colInterZD IsNot Nothing AndAlso varPoleAreaInterElem.colInterZD.Count > 0 Then
                    blnFloor = True
                End If
            End If

            If arrRule.Contains("流槽缘") Then
                colLJYConvert = colLJYParam
                varPoleAreaInterElem.colInterLJY = colLJY
            End If
            If arrRule.Contains("圆柱帽") Then
                varPoleAreaInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("帽梁") Then
                varPoleAreaInterElem.colInterYZL = colYZL
            End If
            If arrRule.Contains("帽墙") Then
                ' The "帽墙" and "内嵌墙" rules both write into colInterYZQ.
                CopyCollection(colYZQ, varPoleAreaInterElem.colInterYZQ) '拷贝一份，防止下面再用
            End If
            If arrRule.Contains("内嵌墙") Then
                CopyCollection(colYZNEQ, varPoleAreaInterElem.colInterYZQ) '拷贝一份，防止下面再用
            End If
            If arrRule.Contains("冒板") Then
                varPoleAreaInterElem.colInterYZB = colYZB
            End If
            If arrRule.Contains("预应力梯板") Then
                varPoleAreaInterElem.colInterYZYTB = colYZYTB
                ' Unlike the filtered categories, these three set blnFloor whenever the shared
                ' collection is non-empty, with no intersection test against curEle.
                If varPoleAreaInterElem.colInterYZYTB IsNot Nothing AndAlso varPoleAreaInterElem.colInterYZYTB.Count > 0 Then
                    blnFloor = True
                End If
            End If
            If arrRule.Contains("空腔梯板") Then
                varPoleAreaInterElem.colInterYZKTB = colYZKTB
                If varPoleAreaInterElem.colInterYZKTB IsNot Nothing AndAlso varPoleAreaInterElem.colInterYZKTB.Count > 0 Then
                    blnFloor = True
                End If
            End If
            If arrRule.Contains("冒梯") Then
                varPoleAreaInterElem.colInterYZLT = colYZLT
                If varPoleAreaInterElem.colInterYZLT IsNot Nothing AndAlso varPoleAreaInterElem.colInterYZLT.Count > 0 Then
                    blnFloor = True
                End If
            End If
        End If
        ' If zcHeight does not exceed CGCondition, or the mode is "不计算", the Else branch exits and
        ' curResult is left as it was passed in.
        If zcHeight > CGCondition AndAlso CGAreaMethod.mode <> "不计算" Then '支撑高度大于裁柱点才需要计算挖空面积
            If IsUD(m_doc, curEle, CurGraphy) Then
                ' The formula is replaced rather than appended, and the result is reset to
                ' len/1000 (for example, len 2500 gives 2.5). CalcPoleCGModule1 then receives the
                ' holder, blnFloor and all three mode strings.
                curResult.formula = "挖孔体积=" & CTDbl(len / 1000)
                curResult.result = len / 1000
                CalcPoleCGModule1(curEle, cursolid, curFaceArr, True, blnFloor, cgHeight, mbGirderCondition, CGAddFloorMethod.mode, CGSplitMethod.mode, CGAreaMethod.mode, varPoleAreaInterElem, colLJYConvert, countItem, curResult, characteristic)
            Else


                Dim colResultFlr As New Collection
                Dim varCGCondition As Double
                If CGAreaMethod.mode <> "按照实际高度" Then
                    varCGCondition = CGCondition
                End If
                Dim upHeightModule As Integer
                upHeightModule = upheight - zcDownHeight '透视高度
                If IsHaveCTDownPiller(m_doc, m_app, curEle) Then
                    Dim poleTopHeight As Integer = 0
                    Dim poleBottomHeight As Integer = 0
                    MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, curEle, poleTopHeight, poleBottomHeight)
                    upHeightModule = poleTopHeight - poleBottomHeight
                End If
                If upHeightModule > cgHeight Then
                    upHeightModule = CInt(cgHeight)
                End If

                If isPoleAmountByHeight Then
                    curResult.remark &= "因支撑高度大于" & CTDbl(zcHeight) & "mm所以透视高度等于未打入高度、未落入槽高度"
                End If
                ' Runs before CGCondition and ZJCCondition are used for the lower cut plane and
                ' the floor count below.
                GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGCondition, ZJCCondition)
                Dim varAddFloorAmount As Integer = 0
                Dim bottomGZHeight As Double = zcDownHeight + cgHeight '未落入槽部分模块   
                ' Heights are in millimetres and are divided by 304.8 to give Revit's internal
                ' feet. CutWithHalfSpace keeps the side the plane normal points to, so the
                ' downward normal keeps everything below zcDownHeight + cgHeight. For example, 500
                ' + 2800 places the plane at 3300 mm, about 10.827 ft.
                Dim blackPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, -1), New XYZ(0, 0, bottomGZHeight / 304.8))
                Dim bottomGZMoudleSolid As Solid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, blackPlane) '未落入槽部分
                Dim bottomGZMoudleFaceArr As FaceArray = GetPoleMoudle(bottomGZMoudleSolid)
                '如果打入使用裁柱点以下，打入部分模块重新计算
                If CGAreaMethod.mode = "按照裁柱点到槽低" Then
                    ' The upward normal keeps only what lies above zcDownHeight + CGCondition. In
                    ' this mode the module therefore spans from that height up to the earlier top
                    ' cut.
                    Dim grayPlane As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                    bottomGZMoudleSolid = BooleanOperationsUtils.CutWithHalfSpace(bottomGZMoudleSolid, grayPlane) '未落入槽部分
                    bottomGZMoudleFaceArr = GetPoleMoudle(bottomGZMoudleSolid)
                End If
                Dim flrfaceArr As New FaceArray '计算楼板模块面集合
                Dim allFlrArea As Double = 0
                ' The normal is sampled only at parameter (0.5, 0.5). Faces with |Z| of 0.99 or
                ' more (near-horizontal) and faces with Z exactly 0 (vertical) are left out, so
                ' only sloped faces are summed.
                For Each varFace As Face In bottomGZMoudleSolid.Faces
                    Dim normlevctor As XYZ = varFace.ComputeNormal(New UV(0.5, 0.5))
                    If normlevctor.Z < 0.99 And normlevctor.Z > 0 Then
                        flrfaceArr.Append(varFace)
                    ElseIf normlevctor.Z > -0.99 And normlevctor.Z < 0 Then
                        flrfaceArr.Append(varFace)
                    End If
                Next
                If flrfaceArr IsNot Nothing Then
                    For Each varFace As Face In flrfaceArr
                        ' Face.Area is in square feet; multiplying by 304.8² gives mm², and the
                        ' later /1000/1000 gives m². For example, 2 ft² becomes 185806.08 mm²,
                        ' about 0.186 m².
                        allFlrArea += varFace.Area * 304.8 * 304.8 '楼板面积
                    Next
                End If
                curResult.formula &= "打入部分模块投影面积=" & CTDbl(allFlrArea / 1000 / 1000) & ";"
                curResult.result += allFlrArea / 1000 / 1000

                ' Floors are counted only when ZJCCondition is positive. The height passed is the
                ' smaller of zcHeight and cgHeight, converted with CInt. The characteristic is
                ' then overwritten, not appended, with the incoming characteristic plus the count.
                If ZJCCondition > 0 Then
                    curResult.remark &= GetAddfloor(CInt(If(zcHeight > cgHeight, cgHeight, zcHeight)), CInt(CGCondition), ZJCCondition, CGAddFloorMethod.mode, varAddFloorAmount) & "楼层加法;" '赋值楼层
                    curResult.characteristic = characteristic & "楼层数=" & CStr(varAddFloorAmount) & ";" '楼层数赋值
                End If
                ' GetPoleSubArea works on the sliced module, not on the whole pole, using the
                ' holder's collections. colResultFlr is passed in here and later handed to
                ' GetDedectionsCheckContent.
                Dim varPoleModuleInfo As PoleModuleInfo = GetPoleSubArea(bottomGZMoudleSolid, bottomGZMoudleFaceArr, True, varPoleAreaInterElem, colResultFlr, countItem) '计算模块内各构件扣减面积
                ' The formula text lists the same twenty-four terms that the next statement
                ' subtracts, so changing one category means editing both lines.
                curResult.formula &= "-(" & CTDbl(varPoleModuleInfo.InterYZZModule) & "+" & CTDbl(varPoleModuleInfo.InterYZLModule) & "+" & CTDbl(varPoleModuleInfo.InterYZQModule) & "+" & CTDbl(varPoleModuleInfo.InterYZBModule) & "+" & CTDbl(varPoleModuleInfo.InterYZNEQModule) & "+" & CTDbl(varPoleModuleInfo.InterYZYTBModule) & "+" & CTDbl(varPoleModuleInfo.InterYZKTBModule) & "+" & CTDbl(varPoleModuleInfo.InterYZLTModule) & "+" & CTDbl(varPoleModuleInfo.InterMTJModule) & "+" & CTDbl(varPoleModuleInfo.InterDLJCModule) & "+" & CTDbl(varPoleModuleInfo.InterZDModule) & "+" & CTDbl(varPoleModuleInfo.InterJSJModule) & "+" & CTDbl(varPoleModuleInfo.InterJCLModule) & "+" & CTDbl(varPoleModuleInfo.InterTXJCModule) & "+" & CTDbl(varPoleModuleInfo.InterSBJCModule) & "+" & CTDbl(varPoleModuleInfo.InterZMModule) & "+" & CTDbl(varPoleModuleInfo.InterPoleModule) & "+" & CTDbl(varPoleModuleInfo.InterTWallModule) & "+" & CTDbl(varPoleModuleInfo.InterGirderModule) & "+" & CTDbl(varPoleModuleInfo.InterRFQGirderModule) & "+" & CTDbl(varPoleModuleInfo.InterBoardModule) & "+" & CTDbl(varPoleModuleInfo.InterStairsLandingModule) & "+" & CTDbl(varPoleModuleInfo.InterMCDModule) & "+" & CTDbl(varPoleModuleInfo.InterLJYModule)
                curResult.result -= (varPoleModuleInfo.InterYZZModule + varPoleModuleInfo.InterYZLModule + varPoleModuleInfo.InterYZQModule + varPoleModuleInfo.InterYZNEQModule + varPoleModuleInfo.InterYZBModule + varPoleModuleInfo.InterYZYTBModule + varPoleModuleInfo.InterYZKTBModule + varPoleModuleInfo.InterYZLTModule + varPoleModuleInfo.InterMTJModule + varPoleModuleInfo.InterDLJCModule + varPoleModuleInfo.InterZDModule + varPoleModuleInfo.InterJSJModule + varPoleModuleInfo.InterJCLModule + varPoleModuleInfo.InterTXJCModule + varPoleModuleInfo.InterSBJCModule + varPoleModuleInfo.InterZMModule +
                                 varPoleModuleInfo.InterPoleModule + varPoleModuleInfo.InterTWallModule +
                                 varPoleModuleInfo.InterGirderModule + varPoleModuleInfo.InterRFQGirderModule + varPoleModuleInfo.InterBoardModule +
                                 varPoleModuleInfo.InterStairsLandingModule + varPoleModuleInfo.InterMCDModule + varPoleModuleInfo.InterLJYModule)
                ' Both the formula and the result are multiplied by varAddFloorAmount; for
                ' example, a net 0.8 with 3 floors gives 2.4. If ZJCCondition was not positive,
                ' varAddFloorAmount is still 0 here, so the result becomes 0.
                If CGSplitMethod.mode = "按照裁柱点到槽低" Then
                    curResult.formula = "(" & curResult.formula & ")*" & CStr(varAddFloorAmount)
                    curResult.result = curResult.result * varAddFloorAmount
                End If
                ' Receives the original pole faces in curFaceArr, not the faces of the sliced
                ' module.
                GetDedectionsCheckContent(curFaceArr, colResultFlr, MemoryProperDataClass.CurType, countItem, curResult)
            End If
        Else
            Exit Sub
        End If
    End Sub
End Class
