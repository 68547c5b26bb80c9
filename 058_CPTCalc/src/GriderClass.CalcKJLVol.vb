' Computes the concrete volume of one beam (curEle) in cubic metres and writes a readable formula,
' the result, remarks and a deduction check into calcResult. The rule names in arrRule choose
' which neighbouring element collections go into a GirderVolInterELem, and some rules also set the
' isInterModel switch. When isInterModel is set, the gross box volume is reduced by the
' intersection volumes measured from the solid model. Otherwise a chain of helpers runs in a fixed
' order, each passing its outputs to the next. For one counting item the result may finally be
' multiplied by a floor count.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Electrical
Imports CPTCalc.BaseGraphy
Imports CPTCalc.GeneralFun
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CptLib
Imports ElevationLib

Partial Public Class GriderClass
    Inherits BaseGraphy
    '梁的截面高度，mm
    '梁的截面宽度，mm
    '梁的长度，mm
    '与梁相交的圈梁集合
    '与梁相交的连梁集合
    '与梁相交的砖墙洞口集合
    '与梁相交的砌体墙洞口集合
    '与梁相交的小圈梁集合
    '与梁相交的雨棚圈梁集合
    '与梁相交的雨棚梁集合
    '与梁相交的过梁集合
    '与梁相交的曲墙柱子集合
    '与梁相交的板集合
    '与梁相交的墙集合
    '与梁相交的梁集合
    '与梁相交的圆弧线
    '与梁相交的基础地梁
    '与梁相交的填充墙
    '与梁相交的砖墙
    '与梁相交的结构柱子
    '与梁相交的密铁件
    '与梁相交的吊洞盖板
    '与梁相交的结构柱
    '与梁相交的填充墙
    '与梁相交的松紧剪力墙
    '计算构件与梁模型相交部分
    Private Sub CalcKJLVol(ByVal girderAreaGraphy As GraphicsBlock, ByVal xs As Double, ByVal arrRule As ArrayList, ByVal calcgirderTJ As Double, ByVal colCrossGirder1 As Collection, ByVal colFloor1 As Collection, ByVal colFloor2 As Collection, ByVal colEndCrossWall As Collection,
                             ByVal colParallelGirderParam As Collection, ByVal colTYTGParam As Collection, ByRef calcResult As CalcResult, countItem As String, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod, ByVal ZJCCondition As Double, ByVal zcHeight As Double, ByVal CGCondition As Double, ByVal characteristic As String)
        '定义梁实际模型扣除梁交接模型类
        Dim girderVolInterELem As New GirderVolInterELem

        ' These start as empty collections rather than Nothing, so the board and intersection
        ' steps always get a collection even when the board rule is absent.
        Dim colFloor_1 As New Collection
        Dim colFloor_2 As New Collection
        ' Chooses between the two calculation paths below; only slanted columns or non-empty
        ' intersecting collections from certain rules set it.
        Dim isInterModel As Boolean = False

        ' The three girder and TYTG collections stay Nothing unless their rules are present, and
        ' are passed in that state to GetCrossGirderLength and the board-area step.
        Dim colInterGirder_1 As Collection = Nothing
        Dim colGirder_1 As Collection = Nothing
        Dim colTYTG_1 As Collection = Nothing

        ' Shared accumulator passed to the intersection helpers on both paths and finally to
        ' GetDedectionsCheckContent, so every step sees the same collection.
        Dim colIntersectTH As New Collection
        ' Three flags that tell the volume helpers how to treat colTwall; more than one can be set
        ' when several wall rules are present.
        Dim isSTWall As Boolean = False, isSWall As Boolean = False, isRockPlaster As Boolean = False

        ' Only when this flag is set is the precomputed calcgirderTJ deducted, and only on the
        ' non-intersect path.
        Dim isCalcGJCutModel As Boolean = False

        ' A Nothing or empty rule list skips every rule, leaves isInterModel False and sends the
        ' beam down the helper chain with no extra collections.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '曲墙柱子
            If arrRule.Contains("曲墙柱子") Then
                ' The whole colKQZ set is taken without intersection filtering, but isInterModel
                ' is set only if at least one member is a slanted column.
                girderVolInterELem.colInterPole = colKQZ

                '计算倾斜柱子扣除
                Dim slopePoleCount As Double = 0
                ' Counts slanted columns; non-FamilyInstance elements are skipped by the TypeOf
                ' test before the cast, so the cast cannot fail.
                For Each pole As Element In colKQZ
                    If TypeOf pole Is FamilyInstance AndAlso CType(pole, FamilyInstance).IsSlantedColumn Then
                        slopePoleCount += 1
                    End If
                Next
                If slopePoleCount > 0 Then
                    isInterModel = True
                End If
            End If
            If arrRule.Contains("梁扣除门套窗套") Then
                ' Unlike the wholesale assignments further down, this rule keeps only the elements
                ' that FilterIntersectElement returns for curEle, and switches to the model path
                ' only when that result is non-empty.
                girderVolInterELem.colInterXG = FilterIntersectElement(curEle, colXG, True)
                If girderVolInterELem.colInterXG IsNot Nothing AndAlso girderVolInterELem.colInterXG.Count > 0 Then
                    isInterModel = True
                End If
            End If

            If arrRule.Contains("梁扣除窗套") Then
                girderVolInterELem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If girderVolInterELem.colInterZM IsNot Nothing AndAlso girderVolInterELem.colInterZM.Count > 0 Then
                    isInterModel = True
                End If
            End If
            If arrRule.Contains("梁扣除砖墙") Then
                ' This rule and the two after it assign the same colTwall and differ only in the
                ' flag they set, which later selects how the wall overlap is treated.
                girderVolInterELem.colInterTWall = colTwall
                isSTWall = True
            End If
            If arrRule.Contains("梁扣除桥身配料") OrElse arrRule.Contains("梁扣除雨篷反边") Then
                girderVolInterELem.colInterTWall = colTwall
                isSWall = True
            End If
            If arrRule.Contains("梁扣除内隔墙") Then
                girderVolInterELem.colInterTWall = colTwall
                isRockPlaster = True
            End If
            If arrRule.Contains("梁扣除预制梁") Then
                ' The crossing girders go to the intersection object, while the parallel-girder
                ' parameters and colGirder are kept in locals for the length and board steps of
                ' the helper chain.
                girderVolInterELem.colInterGirder = colCrossGirder1
                colGirder_1 = colParallelGirderParam
                colInterGirder_1 = colGirder
            End If
            ' Fills the floor locals that replace the empty defaults from the top of the method.
            If arrRule.Contains("梁扣除板") Then
                girderVolInterELem.colInterBoard = colFloor
                colFloor_1 = colFloor1
                colFloor_2 = colFloor2
            End If
            If arrRule.Contains("梁扣除圆弧线") Then
                girderVolInterELem.colInterHJD = colHJD
            End If
            If arrRule.Contains("梁扣除填充墙洞口") Then
                colTYTG_1 = colTYTGParam
                girderVolInterELem.colInterTYTG = colTYTG
            End If
            ' Only sets a flag here; the deduction itself is taken from calcgirderTJ further down.
            If arrRule.Contains("计算梁三角体积") Then
                isCalcGJCutModel = True
            End If

            If arrRule.Contains("梁扣除密铁件") Then
                girderVolInterELem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If girderVolInterELem.colInterMTJ IsNot Nothing AndAlso girderVolInterELem.colInterMTJ.Count > 0 Then
                    isInterModel = True
                End If
            End If

            ' Either of the two cover-plate rule names selects the same filtered collection.
            If arrRule.Contains("梁扣除吊洞盖板") OrElse arrRule.Contains("梁扣除吊洞盖板竖放") Then
                girderVolInterELem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If girderVolInterELem.colInterDLJC IsNot Nothing AndAlso girderVolInterELem.colInterDLJC.Count > 0 Then
                    isInterModel = True
                End If
            End If
            If arrRule.Contains("梁扣除结构柱") Then
                girderVolInterELem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If girderVolInterELem.colInterJSJ IsNot Nothing AndAlso girderVolInterELem.colInterJSJ.Count > 0 Then
                    isInterModel = True
                End If
            End If
            ' Repeats the rule-name test used just above and fills a second filtered collection,
            ' so one rule name selects two element sets.
            If arrRule.Contains("梁扣除结构柱") Then
                girderVolInterELem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If girderVolInterELem.colInterJCL IsNot Nothing AndAlso girderVolInterELem.colInterJCL.Count > 0 Then
                    isInterModel = True
                End If
            End If
            If arrRule.Contains("梁扣除填充墙") OrElse arrRule.Contains("梁扣除填充墙全部") Then
                girderVolInterELem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If girderVolInterELem.colInterTXJC IsNot Nothing AndAlso girderVolInterELem.colInterTXJC.Count > 0 Then
                    isInterModel = True
                End If
            End If
            If arrRule.Contains("梁扣除松紧剪力墙") Then
                girderVolInterELem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If girderVolInterELem.colInterSBJC IsNot Nothing AndAlso girderVolInterELem.colInterSBJC.Count > 0 Then
                    isInterModel = True
                End If
            End If
            If arrRule.Contains("梁扣除圈梁") Then
                girderVolInterELem.colInterYZZ = colYZZ
            End If
            '    计算连梁
            If arrRule.Contains("梁扣除连梁") Then
                girderVolInterELem.colInterYZL = colYZL
            End If
            '    计算砖墙洞口
            If arrRule.Contains("梁扣除砖墙洞口") Then
                ' Both opening rules copy into the same colInterYZQ collection, so when both are
                ' present the two sets of openings end up in one target.
                CopyCollection(colYZQ, girderVolInterELem.colInterYZQ)
            End If
            '    砌块墙洞口
            If arrRule.Contains("梁扣除砌体墙洞口") Then
                CopyCollection(colYZNEQ, girderVolInterELem.colInterYZQ)
            End If
            '    圈梁小构件
            If arrRule.Contains("梁扣除圈梁小构件") Then
                girderVolInterELem.colInterYZB = colYZB
            End If
            '    雨棚圈梁
            If arrRule.Contains("梁扣除雨棚圈梁") Then
                ' Each of these last three rules assigns its collection unfiltered but still
                ' switches to the model path when that collection has any members.
                girderVolInterELem.colInterYZYTB = colYZYTB
                If girderVolInterELem.colInterYZYTB IsNot Nothing AndAlso girderVolInterELem.colInterYZYTB.Count > 0 Then
                    isInterModel = True
                End If
            End If
            '    雨棚梁
            If arrRule.Contains("梁扣除雨棚梁") Then
                girderVolInterELem.colInterYZKTB = colYZKTB
                If girderVolInterELem.colInterYZKTB IsNot Nothing AndAlso girderVolInterELem.colInterYZKTB.Count > 0 Then
                    isInterModel = True
                End If
            End If
            '    梁扣除过梁
            If arrRule.Contains("梁扣除过梁") Then
                girderVolInterELem.colInterYZLT = colYZLT
                If girderVolInterELem.colInterYZLT IsNot Nothing AndAlso girderVolInterELem.colInterYZLT.Count > 0 Then
                    isInterModel = True
                End If
            End If


        End If
        '存在梁交接扣除模型
        If isInterModel Then
            ' Flag returned by the first model calculation; True makes the method repeat the
            ' measurement with GetPolygonGirderIntersectVol2.
            Dim interZZGGeo As Boolean = False
            '根据实际模型获取实际体积
            Dim actualInfo As GirderVolInfo = GetPolygonGirderIntersectVol1(curEle, isSTWall, isSWall, isRockPlaster, girderVolInterELem, colIntersectTH, countItem, interZZGGeo)
            '实际模型求不到，体积求差求得扣除量
            If interZZGGeo Then
                ' This replaces actualInfo completely, so none of the values from the first call
                ' are kept.
                actualInfo = GetPolygonGirderIntersectVol2(curEle, isSTWall, isSWall, isRockPlaster, girderVolInterELem, colIntersectTH, countItem)
            End If

            ' The formula text and the numeric result are built separately, so any change to one
            ' term must be made in both to keep them matching.
            calcResult.formula = "梁体积=" & CTDbl(width / 1000.0) & "(梁截面宽)*" & CTDbl(height / 1000.0) & "(梁截面高)*" & CTDbl(length / 1000.0)

            ' Dimensions are in mm and converted to m before multiplying; for example, width 200,
            ' height 500 and length 6000 give 0.2*0.5*6 = 0.6 m³.
            calcResult.result = width / 1000.0 * (height / 1000.0) * (length / 1000.0)
            ' Each intersection volume is in mm³ and divided by 1000 three times to give m³, so
            ' 30,000,000 mm³ shows as 0.03.
            calcResult.formula += "-(" & CTDbl(actualInfo.interYZZVol / 1000 / 1000 / 1000) & "(与圈梁相交体积)+" & CTDbl(actualInfo.interYZLVol / 1000 / 1000 / 1000) _
            & "(与连梁相交体积)+" & CTDbl(actualInfo.interYZQVol / 1000 / 1000 / 1000) & "(与砖洞口体积)" _
            & "+" & CTDbl(actualInfo.InterYZNEQVol / 1000 / 1000 / 1000) & "(与砌体墙洞口体积)" & "+" & CTDbl(actualInfo.interYZBVol / 1000 / 1000 / 1000) & "(与小圈梁体积)" _
            & "+" & CTDbl(actualInfo.interYZYTBVol / 1000 / 1000 / 1000) & "(与雨棚圈梁体积)" _
            & "+" & CTDbl(actualInfo.interYZKTBVol / 1000 / 1000 / 1000) & "(与雨棚梁体积)" _
            & "+" & CTDbl(actualInfo.interYZLTVol / 1000 / 1000 / 1000) & "(与过梁体积)" _
            & "+" & CTDbl(actualInfo.interXGVol / 1000 / 1000 / 1000) & "(与结构柱体积)" _
            & "+" & CTDbl(actualInfo.interMTJVol / 1000 / 1000 / 1000) & "(与密铁件体积)" _
            & "+" & CTDbl(actualInfo.interDLJCVol / 1000 / 1000 / 1000) & "(与吊洞盖板体积)" _
            & "+" & CTDbl(actualInfo.interJSJVol / 1000 / 1000 / 1000) & "(与结构柱体积)" _
            & "+" & CTDbl(actualInfo.interJCLVol / 1000 / 1000 / 1000) & "(与基础梁体积)" _
            & "+" & CTDbl(actualInfo.interTXJCVol / 1000 / 1000 / 1000) & "(与填充墙体积)" _
            & "+" & CTDbl(actualInfo.interSBJCVol / 1000 / 1000 / 1000) & "(与松紧剪力墙体积)" _
            & "+" & CTDbl(actualInfo.interZMVol / 1000 / 1000 / 1000) & "(与砖墙体积)" _
            & "+" & CTDbl(actualInfo.interPoleVol / 1000 / 1000 / 1000) & "(与曲墙柱子体积)" _
            & "+" & CTDbl(actualInfo.interHJDVol / 1000 / 1000 / 1000) & "(与圆弧线体积)" _
            & "+" & CTDbl(actualInfo.interGirderVol / 1000 / 1000 / 1000) & "(与混凝土梁体积)" _
            & "+" & CTDbl(actualInfo.interTWallVol / 1000 / 1000 / 1000) & "(与混凝土墙体积)" _
            & "+" & CTDbl(actualInfo.interBoardVol / 1000 / 1000 / 1000) & "(与板相交体积)" _
            & "+" & CTDbl(actualInfo.interTYTGVol / 1000 / 1000 / 1000) & ")"
            '实际模型求得，体积相减
            calcResult.result -= (actualInfo.interYZZVol + actualInfo.interYZLVol + actualInfo.interYZQVol + actualInfo.InterYZNEQVol _
                     + actualInfo.interYZBVol + actualInfo.interYZYTBVol + actualInfo.interYZKTBVol + actualInfo.interYZLTVol + actualInfo.interXGVol _
                     + actualInfo.interMTJVol + actualInfo.interDLJCVol + actualInfo.interJSJVol _
                     + actualInfo.interJCLVol + actualInfo.interTXJCVol + actualInfo.interSBJCVol + actualInfo.interZMVol _
                     + actualInfo.interPoleVol + actualInfo.interHJDVol + actualInfo.interTWallVol _
                     + actualInfo.interGirderVol + actualInfo.interBoardVol + actualInfo.interTYTGVol) / 1000 / 1000 / 1000
        Else
            ' Volumes in mm³ filled by the helper chain and subtracted in the final expression;
            ' the starting zeros are kept for any term a helper does not set.
            Dim totalGroovVol As Double = 0
            '    砖墙
            Dim interTwallVol As Double = 0
            Dim interGirderVol As Double = 0
            Dim interGroovVol As Double = 0
            Dim interHandVol As Double = 0
            Dim interYZVol As Double = 0
            Dim interYuTingliangVol As Double = 0
            Dim polyResult As Collection = Nothing
            Dim polyArr() As GraphicsBlock = Nothing


            '            结构墙
            Dim interSTwallVol As Double = 0
            ' Must run first, because polyArr and polyResult start as Nothing here and are then
            ' passed to GetCrossGirderLength, SubEndPointGirder, AddParam and the board-area step.
            SubstractTWallVol(isSTWall, isSWall, isRockPlaster, girderVolInterELem.colInterYZL, girderVolInterELem.colInterPole, girderVolInterELem.colInterHJD, girderVolInterELem.colInterTWall,
    interTwallVol, interHandVol, interYZVol, interSTwallVol, polyArr, polyResult, colEndCrossWall, colIntersectTH, interGirderVol, girderVolInterELem.colInterYZQ, interYuTingliangVol,
    girderVolInterELem.colInterYZB, interGroovVol, totalGroovVol, girderVolInterELem.colInterYZZ)

            Dim interCGMergVol As Double = 0
            Dim secInterTwallVol As Double = 0
            Dim colNotMerge As Collection = Nothing
            Dim interTopLen As Double = 0

            Dim interSideGirderVol As Double = 0

            Dim arrFrontRear As ElementArray = New ElementArray
            Dim arrLeftRight As ElementArray = New ElementArray
            '梁+板时考虑次梁

            Dim colExtralGirder As Collection = Nothing
            Dim SinkGirderLen As Double = 0

            ' colInterGirder_1 is Nothing unless the precast-girder rule was present;
            ' interCGMergVol and interSideGirderVol are later subtracted from the length, not from
            ' the volume.
            GetCrossGirderLength(colInterGirder_1, False, polyArr, interCGMergVol, interSideGirderVol, arrFrontRear, arrLeftRight, polyResult, colNotMerge, interTopLen, SinkGirderLen, colExtralGirder, colIntersectTH)
            '        梁两端与附加梁重叠部分
            SubEndPointGirder(curEle, polyArr, arrFrontRear, arrLeftRight, interSideGirderVol, interCGMergVol, secInterTwallVol, colNotMerge, colExtralGirder, colIntersectTH)
            '获取梁与其他模型相交部分体积
            AddParam(polyResult, colNotMerge)
            Dim girderOioInterNum As Double = 0
            Dim notMergeBoardVol As Double = 0
            ' Returns the overlap with floors; notMergeBoardVol and girderOioInterNum are passed
            ' alongside for the same step, and notMergeBoardVol is subtracted separately in the
            ' result.
            Dim boardInterVol As Double = GetGirderVolumeBoardAreaByEntity(curEle, girderAreaGraphy, xs, colFloor_1, colGirder_1, colTYTG_1,
                    polyResult, girderOioInterNum, interTopLen, notMergeBoardVol, colIntersectTH)
            '            扣除其他模型相交部分体积
            boardInterVol += GetGirderIntersectVol(curEle, girderVolInterELem, colFloor_1, colFloor_2, colIntersectTH, countItem)
            Dim gjIntCutVol As Double = 0
            If isCalcGJCutModel Then
                gjIntCutVol = calcgirderTJ
            End If
            Dim interZZGGeo As Boolean = False
            ' On this path only the wall part of the model result is used, and it is added to
            ' interSTwallVol.
            Dim actualInfo As GirderVolInfo = GetPolygonGirderIntersectVol2(curEle, isSTWall, isSWall, isRockPlaster, girderVolInterELem, colIntersectTH, countItem, interZZGGeo)
            interSTwallVol += actualInfo.interTWallVol
            calcResult.formula = "梁体积=" & CTDbl(width / 1000.0) & "(梁截面宽)*" & CTDbl(height / 1000.0) & "(梁截面高)*" & CTDbl(length / 1000.0) _
            & "(梁长度)-" & CTDbl(interCGMergVol / 1000.0) & "(前后梁重景)-" & CTDbl(interSideGirderVol / 1000.0) & "(前后混凝内墙重)-" & CTDbl(totalGroovVol / 1000 / 1000 / 1000) & "(与圈梁相交体积)" _
            & "-" & CTDbl(interTwallVol / 1000 / 1000 / 1000) & "(与砖墙相交体积)" _
            & "-" & CTDbl(interGirderVol / 1000 / 1000 / 1000) & "(与混凝土梁体积)" _
            & "-" & CTDbl(interGroovVol / 1000 / 1000 / 1000) & "(起步板阶下斜梁嵌入梁的体积)" _
            & "-" & CTDbl(interYuTingliangVol / 1000 / 1000 / 1000) & "(与砖墙体积)" _
            & "-" & CTDbl(interHandVol / 1000 / 1000 / 1000) & "(与曲墙柱子体积)" _
            & "-" & CTDbl(interYZVol / 1000 / 1000 / 1000) & "(与混凝土梁体积)" _
            & "-" & CTDbl(interSTwallVol / 1000 / 1000 / 1000) & "(与圆弧线体积)" _
            & "-" & CTDbl(interTopLen / 1000 / 1000 / 1000) & "(与混凝土墙体积)" _
            & "-" & CTDbl(boardInterVol / 1000 / 1000 / 1000) & "(梁上与板重合部分体积)" _
            & "-" & CTDbl(gjIntCutVol) & "(梁三角体积)" _
            & "-" & CTDbl(notMergeBoardVol / 1000 / 1000 / 1000)
            ' interCGMergVol and interSideGirderVol shorten the beam in mm before the section area
            ' is applied, and gjIntCutVol is subtracted after the conversion because it is already
            ' in m³; for example, 200*500*(6000-300) = 570,000,000 mm³ gives 0.57 m³, minus any
            ' further mm³ terms divided by 10^9.
            calcResult.result = (width * height * (length - interCGMergVol - interSideGirderVol) - totalGroovVol - interTwallVol - interGirderVol - interGroovVol - interYuTingliangVol - interHandVol - interYZVol _
                                  - interSTwallVol - interTopLen - boardInterVol - notMergeBoardVol) / 1000 / 1000 / 1000 - gjIntCutVol
        End If
        ' Floor count used by the split below; it stays 0 when ZJCCondition is not positive,
        ' because GetAddfloor is not called then.
        Dim flag As Integer = 0
        ' Floor handling applies only when countItem equals the string returned by this lookup.
        If countItem = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23128) Then
            If (ZJCCondition > 0) Then
                ' Appends the floor text to the remark and writes the count stored in flag into
                ' the characteristic.
                calcResult.remark += GetAddfloor(CInt(zcHeight), CInt(CGCondition), ZJCCondition, CGAddFloorMethod.mode, flag) & "跨层，"
                calcResult.characteristic = characteristic + "跨层数" & flag & ";"
            End If
            ' With this split mode both the formula text and the result are scaled by flag, so a
            ' count of 0 makes the result 0 and a count of 3 triples it.
            If (CGSplitMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274)) Then
                calcResult.formula = "(" + calcResult.formula + ")*" & flag
                calcResult.result *= flag
            End If
        End If


        ' Runs on both paths after any floor scaling, passing the accumulated colIntersectTH so
        ' the check content reflects every element collected above.
        GetDedectionsCheckContent(curEle, colIntersectTH, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    End Class
