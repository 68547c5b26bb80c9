' Computes the formwork quantity for one polygonal-section beam (curEle) and writes the text
' formula and numeric result into calcResult. The deduction rule names in arrRule pick which
' class-level element collections go into a GirderModuleInterElem, and each rule that shares
' colTwall also raises its own flag. When the support height and the size conditions allow, the
' bottom face is tested for intersections and the bottom mould length and area are measured. The
' base area plus the section area, minus every deduction in GirderModuleInfo, is then scaled by
' the support height. GetSideFaceCheckContent runs last on the same calcResult.
Imports Autodesk.Revit.DB
Imports CPTCalc.CreationClass
Imports CPTCalc.FamilyClass
Imports CPTCalc.PubModule
Imports CptLib
Partial Public Class GriderClass
    Inherits BaseGraphy




    ''' <summary>
    ''' 多边形截面梁的模板面积测算
    ''' </summary>
    ''' <param name="dtface">单个多边形截面</param>
    ''' <param name="listSideFace">单个多边形截面对应的模板面</param>
    ''' <param name="lowestFace">梁的最低处的面</param>
    ''' <param name="girderLength">梁的投影长度</param>
    ''' <param name="sideArea">梁一侧的面积</param>
    ''' <param name="mouldArea">梁模板面积</param>
    ''' <param name="mouldLen">梁模板长度</param>
    ''' <param name="lowestLen">梁底模长度</param>
    ''' <param name="lowestArea">梁底模面积</param>
    ''' <param name="dtArea">梁横截面积</param>
    ''' <param name="IsAnGirder">是否是斜梁</param>
    ''' <param name="zcHeight">支设高度</param>
    ''' <param name="crossCondition">横截面判断条件</param>
    ''' <param name="arrRule">扣减规则集合</param>
    ''' <param name="colCrossGirder1">梁横截面上相触的所有梁集合(下同)</param>
    Private Sub CalcPolygonKjlGDMBZC(dtface As Collection, listSideFace As List(Of Face), lowestFace As Face, girderLength As Double, sideArea As Double,
                                     mouldArea As Double, mouldLen As Double, lowestLen As Double, lowestArea As Double, dtArea As Double,
                                     IsAnGirder As Boolean, zcHeight As Double, zcHeightCondition As Double, plyCondition As Double,
                                     crossCondition As Double, arrRule As ArrayList, colCrossGirder1 As Collection, colCrossGirder2 As Collection,
                                     ByRef calcResult As CptLib.CalcResult, countItem As String, sizeCondition As Boolean)
        ''  2,获取多边形梁横截面相交的元素的模块化
        Dim interRectModuleElem = New GirderModuleInterElem
        ''  3,每个梁侧面积扣减标志，用来区分是否已经扣减过
        Dim colMouldFlag As New Collection
        ''  10,根据传入的扣减规则计算它们的模块化
        Dim wallFlag = False
        ' The four flags tell the two GetPolygonGirderIntersectMouldArea calls which
        ' colTwall-based rule was chosen, since all four rules put the same colTwall into
        ' colInterTWall.
        Dim beamflag = False
        Dim floorFlag = False
        Dim roofFlag = False
        ' A Nothing or empty rule list leaves every colInter collection unset and every flag
        ' False, so no element kind is handed on for deduction.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '' 现浇转扣建筑构件规则
            '斜柱
            If arrRule.Contains("现浇吊模柱") Then
                ' The whole column collection is handed on here without FilterIntersectElement
                ' narrowing, unlike the embedded-part rules below.
                interRectModuleElem.colInterPole = colKQZ
                '计算斜柱和梁表面相交的个数
                Dim xZhuCount As Double = 0
                ' Counts slanted columns in colKQZ by checking for a FamilyInstance whose
                ' IsSlantedColumn is True; other element types are skipped.
                For Each obj As Element In colKQZ
                    If TypeOf obj Is FamilyInstance AndAlso DirectCast(obj, FamilyInstance).IsSlantedColumn = True Then
                        xZhuCount += 1
                    End If
                Next
            End If
            '预留金属格栅
            If arrRule.Contains("现浇吊模金属格栅") Then
                ' The embedded-part rules pass each source collection through
                ' FilterIntersectElement with curEle, rather than handing on the whole collection
                ' as the structural rules do.
                interRectModuleElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
            End If
            '楼梯扣板模块化
            If arrRule.Contains("现浇吊模楼梯") Then
                interRectModuleElem.colInterStairs = colStairs
            End If
            '机电定位套管
            If arrRule.Contains("现浇吊模机电套管") Then
                interRectModuleElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
            End If
            '钢板螺母筋
            If arrRule.Contains("现浇吊模钢板螺母筋") OrElse arrRule.Contains("现浇吊模四个钢板螺母筋") Then
                ' Either of the two steel-plate nut-bar rule names fills the same colInterDLJC;
                ' the first name also fills colInterLJY further down.
                interRectModuleElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            '集水井
            If arrRule.Contains("现浇吊模集水井八个洞") Then
                interRectModuleElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            '尖撑螺栓
            If arrRule.Contains("现浇吊模尖撑螺栓") Then
                interRectModuleElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            '通线接插件
            If arrRule.Contains("现浇吊模通线接插件") OrElse arrRule.Contains("现浇吊模通线接插件左右两侧") Then
                ' Either connector rule name, the plain one or the both-sides one, gives the same
                ' colInterTXJC.
                interRectModuleElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            '水泵接插件
            If arrRule.Contains("现浇吊模水泵接插件") Then
                interRectModuleElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
            End If
            '' 现浇转扣建筑构件规则
            '圆形墙
            If arrRule.Contains("现浇吊模剪力墙") Then
                ' Rules are matched by exact string equality through ArrayList.Contains, so a name
                ' that differs by even one character matches nothing.
                interRectModuleElem.colInterTWall = colTwall
                wallFlag = True
            End If
            '套管研究
            If arrRule.Contains("现浇墙上留洞") OrElse arrRule.Contains("现浇墙上防火板") Then
                ' The hole rule and the fire-board rule share one branch and so cannot be told
                ' apart later; both only raise beamflag.
                interRectModuleElem.colInterTWall = colTwall
                beamflag = True
            End If
            If arrRule.Contains("现浇楼板上侧面留洞") Then
                interRectModuleElem.colInterTWall = colTwall
                floorFlag = True
            End If
            If arrRule.Contains("现浇吊模平台剪力墙") Then
                interRectModuleElem.colInterTWall = colTwall
                roofFlag = True
            End If
            ' Three different rule names assign the same pair colCrossGirder1 and colCrossGirder2,
            ' so listing more than one of them gives the same result as listing one.
            If arrRule.Contains("现浇吊模平台梁") Then
                interRectModuleElem.colInterGirder1 = colCrossGirder1
                interRectModuleElem.colInterGirder2 = colCrossGirder2
            End If
            If arrRule.Contains("现浇吊模平台楼板1") Then
                interRectModuleElem.colInterBoard = colFloor
            End If
            If arrRule.Contains("现浇吊模集水坑") Then
                interRectModuleElem.colInterHJD = colHJD
            End If
            If arrRule.Contains("现浇转吊模停靠压边条") Then
                interRectModuleElem.colInterTYTG = colTYTG
            End If
            If arrRule.Contains("现浇吊模核电止水钢板，每处高度都是两个止水板引用的同一个构件") Then
                interRectModuleElem.colInterGirder1 = colCrossGirder1
                interRectModuleElem.colInterGirder2 = colCrossGirder2
            End If
            If arrRule.Contains("现浇吊模核电止水钢板跟止水板是同一个构件") Then
                interRectModuleElem.colInterGirder1 = colCrossGirder1
                interRectModuleElem.colInterGirder2 = colCrossGirder2
            End If
            If arrRule.Contains("现浇吊模楼梯踏步") Then
                interRectModuleElem.colInterStairsLanding = colStairsLanding
            End If
            If arrRule.Contains("吊模扣压块31625") Then
                interRectModuleElem.colInterYX = colYX
            End If
            If arrRule.Contains("现浇吊模匹东侧小柱31626") Then
                interRectModuleElem.colInterYP = colYP
            End If
            ' This name also fills colInterDLJC above, so one rule feeds two deduction
            ' collections.
            If arrRule.Contains("现浇吊模钢板螺母筋") Then
                interRectModuleElem.colInterLJY = colLJY
            End If
            If arrRule.Contains("建筑明细表预制墙") Then
                interRectModuleElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("建筑明细表预制柱") Then
                interRectModuleElem.colInterYZL = colYZL
            End If
            If arrRule.Contains("建筑明细表预制墙梁柱") Then
                ' This rule and the next both copy into colInterYZQ through CopyCollection, so
                ' with both rules present both source collections end up in that target.
                CopyCollection(colYZQ, interRectModuleElem.colInterYZQ)
            End If
            If arrRule.Contains("建筑明细表预制墙梁柱主体结构") Then
                CopyCollection(colYZNEQ, interRectModuleElem.colInterYZQ)
            End If
            If arrRule.Contains("建筑明细表预制板") Then
                interRectModuleElem.colInterYZB = colYZB
            End If
            If arrRule.Contains("建筑明细表预制梯板") Then
                interRectModuleElem.colInterYZYTB = colYZYTB
            End If
            If arrRule.Contains("建筑明细表外墙保温梯板") Then
                interRectModuleElem.colInterYZKTB = colYZKTB
            End If
            If arrRule.Contains("建筑明细表预制楼梯梯梁") Then
                interRectModuleElem.colInterYZLT = colYZLT
            End If
        End If


        '' 传入计算后的返回值开始计算实际各个模板面积
        If zcHeight > 0 Then
            ' Measurement runs only if one of these holds: the support height exceeds
            ' zcHeightCondition, sideArea exceeds crossCondition, or sizeCondition is True.
            ' Otherwise calcResult is left as it came in, but it is still scaled by zcHeight
            ' below.
            If zcHeight > zcHeightCondition OrElse sideArea > crossCondition OrElse sizeCondition = True Then

                '' 7,获取多边形梁底模面积实体交集,起始步
                Dim IsIntersect As Boolean = False
                Dim colLowestFace As New Collection
                Dim moduleInfo As GirderModuleInfo
                colLowestFace.Add(lowestFace)
                ' This first intersection pass sets IsIntersect, which decides whether any
                ' bottom-mould measuring happens at all.
                moduleInfo = GetPolygonGirderIntersectMouldArea1(curEle, wallFlag, beamflag, floorFlag, roofFlag, lowestFace, interRectModuleElem, colMouldFlag, countItem, IsIntersect)
                If IsIntersect Then
                    '' 获取梁的底模周长，和横截面周长,以获取多边形梁底模和横截面交汇的线
                    Dim listMBLine As New List(Of Autodesk.Revit.DB.Curve)
                    Dim listDTCurve As New List(Of Autodesk.Revit.DB.Curve)
                    ' A solid of the beam is built once and shared by both
                    ' GetPolygonGirderMBLength variants below.
                    Dim gSolid As Solid = CreationClass.CreateGirderSolid(curEle)
                    Dim colMbFace As New Collection
                    colMbFace.Add(lowestFace)
                    ' A FamilyInstance or Wall whose location is a LocationCurve is measured along
                    ' that curve, and the cross-section mid-line path is skipped.
                    If TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall Then
                        If Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                            GetPolygonGirderMBLength2(PubModule.m_app, curEle, mouldLen, 0, mouldArea, New Collection, lowestFace, lowestLen, lowestArea, dtface)
                            ' The jump leads straight to the closing intersection pass, so gSolid
                            ' and listDTCurve are not used on this path.
                            GoTo ErrHand
                        End If
                    End If
                    '' 获取梁的多边形横截面的中线,起始点
                    GetMidLine1(curEle, listDTCurve)
                    IsMouldOfArea = True '' 确保在画多边形底模面积时用到多边形梁的侧面面积
                    ' With a mid-line found, measuring follows those curves; without one,
                    ' GetPolygonGirderMBLength3 works from the solid and the side faces alone.
                    If listDTCurve.Count > 0 Then
                        GetPolygonGirderMBLength2(curEle, gSolid, listDTCurve, mouldArea, New Collection, lowestFace, lowestArea, listSideFace, New List(Of Face), dtface)
                    Else
                        '' 未获取到横截面中线的情况
                        GetPolygonGirderMBLength3(curEle, gSolid, mouldArea, New Collection, lowestFace, lowestArea, listSideFace, New List(Of Face))
                    End If
' Every path through the intersect branch ends here, and the second pass replaces moduleInfo, so
' the deductions used below come from this pass.
ErrHand:

                    '' 4,获取梁截面高度与梁底模交汇的实体，计算梁截面高度与梁底模交汇的面积,结尾步
                    moduleInfo = GetPolygonGirderIntersectMouldArea2(curEle, wallFlag, beamflag, floorFlag, roofFlag, lowestFace, interRectModuleElem, colMouldFlag, countItem)
                End If


                '筒直梁
                If IsAnGirder = False Then
                    '' 3,测算梁截面底部的模板面积,起始步
                    calcResult.formula = "梁底筒直立面面积：" & CTDbl(lowestArea / 1000 / 1000)
                    ' The value lowestArea holds at this point, divided by 1000 twice, starts the
                    ' result; for example 2,000,000 gives 2.
                    calcResult.result = lowestArea / 1000 / 1000
                    ' The formula text lists every deduction in the same order as the subtraction
                    ' below, so the shown formula and the number can be checked against each
                    ' other.
                    calcResult.formula += "-(预制墙:" & CTDbl(moduleInfo.interYZZModule) & "+预制柱:" & CTDbl(moduleInfo.interYZLModule) & "+预制墙梁柱:" & CTDbl(moduleInfo.interYZQModule) & "+预制墙梁柱主体:" & CTDbl(moduleInfo.interYZNEQModule) &
                    "+预制板:" & CTDbl(moduleInfo.interYZBModule) &
                    "+预制梯板:" & CTDbl(moduleInfo.interYZYTBModule) & "+外保温梯板:" & CTDbl(moduleInfo.interYZKTBModule) & "+预制楼梯梯梁:" & CTDbl(moduleInfo.interYZLTModule) & "+机电套管:" & CTDbl(moduleInfo.interMTJModule) &
                    "+钢板螺母筋:" & CTDbl(moduleInfo.interDLJCModule) & "+集水井:" & CTDbl(moduleInfo.interJSJModule) & "+尖撑螺栓:" & CTDbl(moduleInfo.interJCLModule) & "+通线接插件:" & CTDbl(moduleInfo.interTXJCModule) &
                    "+水泵接插件:" & CTDbl(moduleInfo.interSBJCModule) &
                    "+预留金属格栅:" & CTDbl(moduleInfo.interZMModule) & "+预制立柱:" & CTDbl(moduleInfo.interPoleModule) & "+悬挂管网(预制):" & CTDbl(moduleInfo.interHJDModule) & "+扣减构件数量:" & CTDbl(moduleInfo.interGirderModule) &
                    "+扣减圆形墙模数:" & CTDbl(moduleInfo.interTWallModule) &
                    "+留洞模型:" & CTDbl(moduleInfo.interBoardModule) &
                    "+斜梁扣楼梯底板模块化:" & CTDbl(moduleInfo.interStairsModule) & "+楼梯踏步模型:" & CTDbl(moduleInfo.interStairsLandingModule) & "+预埋件模型:" & CTDbl(moduleInfo.interYPModule) & "+吊模极端情况模型图形:" & CTDbl(moduleInfo.interTYTGModule) & "+悬挂管网模型图形:" & CTDbl(moduleInfo.interYXModule) & "+螺杆洞锥台模型:" & CTDbl(moduleInfo.interLJYModule) & ")+多边形梁底面积:" & CTDbl(dtArea / 1000 / 1000)
                    ' The section area, scaled the same way, is added and all deduction values are
                    ' subtracted. Example: dtArea 500,000 gives 0.5, and deductions totalling 0.3
                    ' turn 2 into 2.2.
                    calcResult.result += ((dtArea / 1000 / 1000) - (moduleInfo.interYZZModule + moduleInfo.interYZLModule + moduleInfo.interYZQModule + moduleInfo.interYZNEQModule + moduleInfo.interYZBModule + moduleInfo.interYZYTBModule + moduleInfo.interYZKTBModule + moduleInfo.interYZLTModule + moduleInfo.interZMModule + moduleInfo.interPoleModule + moduleInfo.interHJDModule + moduleInfo.interGirderModule + moduleInfo.interTWallModule + moduleInfo.interMTJModule + moduleInfo.interDLJCModule + moduleInfo.interJSJModule + moduleInfo.interJCLModule + moduleInfo.interBoardModule + moduleInfo.interStairsModule + moduleInfo.interTXJCModule + moduleInfo.interSBJCModule + moduleInfo.interStairsLandingModule + moduleInfo.interYPModule + moduleInfo.interTYTGModule + moduleInfo.interYXModule + moduleInfo.interLJYModule))
                    ''  3,测算梁截面底部的模板面积,结尾步
                End If
            End If
            ''  5,测算斜梁底部的模板面积,结束步
            calcResult.formula = "(" & calcResult.formula & ")*1*" & CTDbl(zcHeight / 1000)
            ' The support height is divided by 1000 and multiplied in; with zcHeight 3000 the
            ' example 2.2 becomes 6.6. For a slanted beam (IsAnGirder True), calcResult was not
            ' set above, so its incoming values are what get scaled here.
            calcResult.result *= (zcHeight / 1000)


            '' 测算侧面模板面积,起始步
            GetSideFaceCheckContent(True, False, lowestFace, dtface, calcResult)
            ''  8,测算侧面模板面积,结尾步
        End If
    End Sub

End Class
