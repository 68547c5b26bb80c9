' Computes the surface-area quantity of one beam in square metres and writes both a readable
' formula string and a numeric result into calcResult. It first turns the deduction rules selected
' in arrRule into instance collections and flags, gathered on a GirderModuleInterElem. If any rule
' finds slanted columns or a non-empty set of intersecting elements, and the beam is not flagged
' isAnGirder, it takes a gross-area shortcut and hands the rest to CalcGirderMould. Otherwise it
' runs a fixed chain of helper calls whose areas are subtracted from the gross area. The colEle
' collection is shared by every helper in that chain and is finally passed to the check-content
' routine.
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CptLib
Imports BaseControlLib
Imports CadLib
Imports GraphicsMathLib
Imports RevitLib.RevitTool
Imports RevitLib.ProperData
Imports ElevationLib
Imports CPTCalc.PubModule

Partial Public Class GriderClass
    Inherits BaseGraphy
#Region "主方法"

    ''' <summary>
    ''' 计算横梁工程量
    ''' </summary>
    ''' <param name="listSideFace">横梁的四个面集合，不经过横梁直接绘制长方体则设置为nothing</param>
    ''' <param name="girderSides">横梁的2个侧面,第0个是 xseq =0的线面，第1个是 xseq =1或者3的面</param>
    ''' <param name="xs">求横梁端面积要使用</param>
    ''' <param name="zcHeight">用于判断横梁是否扣除柱，梁默认为0</param>
    ''' <param name="arrRule">扣减关系</param>
    ''' <param name="colParallelGirder">与横梁平行的横梁集合</param>
    ''' <param name="colParallelGirderParam">与横梁平行的横梁集合 保护层厚度参数集合</param>
    ''' <param name="colEndCrossWall">横梁端部横墙</param>
    ''' <param name="countItem">构建类型的名字，用来判断是否要考虑立模板</param>
    ''' <param name="calcResult">工程量计算结果</param>
    Private Sub CalcLlArea(ByVal listSideFace As List(Of Face), _
                           ByVal girderSides() As GraphicsBlock, ByVal xs As Integer, ByVal isAnGirder As Boolean, ByVal zcHeight As Double,
                           ByVal arrRule As ArrayList, ByVal colParallelGirder As Collection, _
                           ByVal colParallelGirderParam As Collection, ByVal colCrossGirder1 As Collection, _
                           ByVal colCrossGirder2 As Collection, ByVal colEndCrossWall As Collection, _
                           ByVal colTYTGParam As Collection, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, _
                            ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Carries every intersecting-element collection selected below, so the mould routines
        ' (CalcGirderMould, GetPolygonGirderIntersectMouldArea2) receive one object instead of
        ' many parameters.
        Dim girderModuleInterElem As New GirderModuleInterElem
        ' Shared by every helper call in the detailed path and read at the end by
        ' GetDedectionsCheckContent, so all those calls must receive this same instance.
        Dim colEle As New Collection
        ' Becomes True when any rule below finds something that needs the mould calculation; once
        ' set it is never reset, so one hit anywhere sends the beam down the shortcut path.
        Dim isNeedCalcGirderModel As Boolean = False
        ' These stay Nothing unless their rule is selected; helpers later receive Nothing for any
        ' deduction that was not chosen.
        Dim col_KQZ As Collection = Nothing
        Dim col_SubBoard As Collection = Nothing
        Dim col_HJD As Collection = Nothing
        Dim col_SubBeam As Collection = Nothing
        Dim col_BoardProtectLayer As Collection = Nothing
        Dim col_FloorFinishedElevation As Collection = Nothing
        Dim col_YX_Param As Collection = Nothing
        Dim col_StairsLanding As Collection = Nothing
        Dim col_LJY As Collection = Nothing
        Dim col_LJY_Param As Collection = Nothing
        Dim col_YP As Collection = Nothing

        ' Starts True and is only ever assigned True again below, so the top-area step at
        ' GetCrossGirderLengthArea2017_New runs whenever the detailed path is taken.
        Dim isGirderMould As Boolean = True
        Dim isGirderInterTWallWorkSubMould As Boolean = False
        Dim isGirderInterTYTGWorkSubMould As Boolean = False
        Dim isGirderInterHDJCopWorkSubMould As Boolean = False
        Dim isGirderInterTJCColMould As Boolean = False
        Dim isGirderInterTJCBeamMould As Boolean = False
        Dim isGirderInterTWallRoomWorkSubMould As Boolean = False
        Dim isGirderInterTWallStairsWorkSubMould As Boolean = False

        ' With no rules or an empty list, every collection stays Nothing and every flag keeps its
        ' default, so the shortcut is skipped and the detailed path runs with no rule-driven
        ' deductions.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(BtnRule_KQZ) Then
                col_KQZ = Me.colKQZ
                girderModuleInterElem.colInterPole = Me.colKQZ

                ' Counts slanted columns among colKQZ; a single slanted column (k = 1) is enough
                ' to force the mould calculation, while straight columns only supply col_KQZ for
                ' deduction.
                Dim k As Double = 0.0
                For Each obj As Element In Me.colKQZ
                    If TypeOf obj Is FamilyInstance Then
                        If CType(obj, FamilyInstance).IsSlantedColumn Then
                            k = k + 1
                        End If
                    End If
                Next
                If k > 0.0 Then
                    isNeedCalcGirderModel = True
                End If
            End If
            ' FilterIntersectElement narrows colZM to elements meeting curEle; only a non-empty
            ' result triggers the mould path, unlike the stairs rule below, which takes colStairs
            ' unfiltered.
            If arrRule.Contains(BtnRule_ZM) Then
                girderModuleInterElem.colInterZM = Me.FilterIntersectElement(curEle, Me.colZM, True)

                If Not (girderModuleInterElem.colInterZM Is Nothing) AndAlso girderModuleInterElem.colInterZM.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If

            End If
            If arrRule.Contains(BtnRule_楼梯) Then
                girderModuleInterElem.colInterStairs = Me.colStairs
                If Not (girderModuleInterElem.colInterStairs Is Nothing) AndAlso girderModuleInterElem.colInterStairs.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If
            End If
            ' Several rules below assign the same colTwall to col_SubBoard and colInterTWall, so
            ' their order does not matter for these values; each rule differs only in the flag it
            ' raises.
            If arrRule.Contains(BtnRule_内墙) Then
                col_SubBoard = Me.colTwall
                girderModuleInterElem.colInterTWall = Me.colTwall
                isGirderInterTWallWorkSubMould = True
            End If
            ' Either of the two rules raises the same room-work flag, which is later passed to
            ' CalcModulePoleWallArea and the mould routines.
            If arrRule.Contains(BtnRule_外墙) OrElse arrRule.Contains(btnUnOutCalcRule_NeiQiang) Then
                col_SubBoard = Me.colTwall
                girderModuleInterElem.colInterTWall = Me.colTwall
                isGirderInterTWallRoomWorkSubMould = True
            End If

            If arrRule.Contains(BtnRule_女儿墙预制墙) Then
                girderModuleInterElem.colInterMTJ = Me.FilterIntersectElement(curEle, Me.colMtj, True)
                If Not (girderModuleInterElem.colInterMTJ Is Nothing) AndAlso girderModuleInterElem.colInterMTJ.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If

            End If

            If arrRule.Contains(BtnRule_电梯井) OrElse arrRule.Contains(btnUnOutCalcRule_Lt_Dtj) Then
                girderModuleInterElem.colInterDLJC = Me.FilterIntersectElement(curEle, Me.colDLJC, True)
                If Not (girderModuleInterElem.colInterDLJC Is Nothing) AndAlso girderModuleInterElem.colInterDLJC.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If
            End If
            If arrRule.Contains(BtnRUle_集水坑) Then

                girderModuleInterElem.colInterJSJ = Me.FilterIntersectElement(curEle, Me.colJSJ, True)
                If Not (girderModuleInterElem.colInterJSJ Is Nothing) AndAlso girderModuleInterElem.colInterJSJ.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If
            End If

            If arrRule.Contains(BtnRule_集成块) Then

                girderModuleInterElem.colInterJCL = Me.FilterIntersectElement(curEle, Me.colJCL, True)

                If Not (girderModuleInterElem.colInterJCL Is Nothing) AndAlso girderModuleInterElem.colInterJCL.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If
            End If
            If arrRule.Contains(BtnRule_填充墙) OrElse arrRule.Contains(btnUnOutCalcRule_Txj) Then

                girderModuleInterElem.colInterTXJC = Me.FilterIntersectElement(curEle, Me.colTXJC, True)
                If Not (girderModuleInterElem.colInterTXJC Is Nothing) AndAlso girderModuleInterElem.colInterTXJC.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If
            End If
            If arrRule.Contains(BtnRule_散水坑) Then
                girderModuleInterElem.colInterSBJC = Me.FilterIntersectElement(curEle, Me.colSBJC, True)
                If Not (girderModuleInterElem.colInterSBJC Is Nothing) AndAlso girderModuleInterElem.colInterSBJC.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If
            End If

            If arrRule.Contains(BtnRule_女儿墙单通道) Then
                col_SubBoard = Me.colTwall
                girderModuleInterElem.colInterTWall = Me.colTwall
                isGirderInterTWallStairsWorkSubMould = True
            End If

            If arrRule.Contains(btnUnOutCalcRule_sde_ee) Then
                col_SubBoard = Me.colTwall
                girderModuleInterElem.colInterTWall = Me.colTwall
                isGirderInterTJCColMould = True
            End If

            ' col_SubBeam feeds the top-area and cross-length steps; colCrossGirder1 and
            ' colCrossGirder2 come from the caller rather than from instance collections.
            If arrRule.Contains(BtnRule_横梁) Then
                col_SubBeam = Me.colGirder
                girderModuleInterElem.colInterGirder1 = colCrossGirder1
                girderModuleInterElem.colInterGirder2 = colCrossGirder2
            End If
            ' The floor collection doubles as col_FloorFinishedElevation for the side and bottom
            ' deductions.
            If arrRule.Contains(BtnRUle_板) Then
                col_FloorFinishedElevation = Me.colFloor
                girderModuleInterElem.colInterBoard = Me.colFloor
            End If

            If arrRule.Contains(BtnRule_滑动带) Then
                col_HJD = Me.colHJD
                girderModuleInterElem.colInterHJD = Me.colHJD
            End If

            ' colTYTGParam reaches the side-face step as col_BoardProtectLayer, while the instance
            ' colTYTG goes to the mould object.
            If arrRule.Contains(btnUnOutCalcRule_TyTg) Then
                col_BoardProtectLayer = colTYTGParam
                girderModuleInterElem.colInterTYTG = colTYTG
            End If

            ' This flag switches the gross area from two sides (2*height) to two sides plus the
            ' bottom (width + 2*height), enables the bottom deduction, and is passed to most
            ' helpers.
            If arrRule.Contains(btnUnOutCalcRule_BeiCaiWu) Then
                isGirderInterTYTGWorkSubMould = True
            End If

            ' isGirderMould is already True, so this rule only adds the cross-beam collections.
            If arrRule.Contains(btnUnOutCalcRule_YongJiangGao_XianBF) Then
                girderModuleInterElem.colInterGirder1 = colCrossGirder1
                girderModuleInterElem.colInterGirder2 = colCrossGirder2
                col_SubBeam = Me.colGirder
                isGirderMould = True
            End If

            ' Raises the flag that enables GetCrossGirderLength and SubEndPointGirder, but that
            ' block runs only when isGirderMould is False.
            If arrRule.Contains(btnUnOutCalcRule_Qal) Then
                col_SubBeam = Me.colGirder
                girderModuleInterElem.colInterGirder1 = colCrossGirder1
                girderModuleInterElem.colInterGirder2 = colCrossGirder2
                isGirderInterTJCBeamMould = True
            End If

            ' Enables the polygon mould step that produces MBArea, which is added, not subtracted,
            ' in the final result.
            If arrRule.Contains(btnUnOutCalcRule_Qal_BiJBF) Then
                isGirderInterHDJCopWorkSubMould = True
            End If

            '电气预留洞
            If arrRule.Contains(btnUnOutCalcRule_dqr) Then
                col_StairsLanding = colStairsLanding
                girderModuleInterElem.colInterStairsLanding = Me.colStairsLanding
            End If

            If arrRule.Contains(btnUnOutCalcRule_EQl) Then
                col_YX_Param = colYXParam
                girderModuleInterElem.colInterYX = Me.colYX
            End If

            If arrRule.Contains(btnUnOutCalcRule_2017Lz) Then
                col_LJY_Param = colLJYParam
                col_LJY = colLJY
                girderModuleInterElem.colInterLJY = Me.colLJY
            End If

            If arrRule.Contains(btnUnOutCalcRule_YP) Then
                col_YP = Me.colYP
                girderModuleInterElem.colInterYP = Me.colYP
            End If

            '给梁的模板结构的柱子类洞口集合
            If arrRule.Contains(btnUnOutCalcRule_QZF) Then
                girderModuleInterElem.colInterYZZ = Me.colYZZ
            End If

            '给梁的模板结构的阳角单铝集合
            If arrRule.Contains(btnUnOutCalcRule_YJDL) Then
                girderModuleInterElem.colInterYZL = Me.colYZL
            End If

            '给梁的模板结构的套方和内弧角线
            If arrRule.Contains(btnUnOutCalcRule_T_F_NHJX) Then
                ' This rule and the next both write into colInterYZQ, so selecting both sends data
                ' from colYZQ and colYZNEQ into the same target collection.
                Me.CopyCollection(Me.colYZQ, girderModuleInterElem.colInterYZQ)
            End If

            '给梁的模板结构的变形套方和内弧线
            If arrRule.Contains(btnUnOutCalcRule_BXTF_NHJX) Then
                Me.CopyCollection(Me.colYZNEQ, girderModuleInterElem.colInterYZQ)
            End If


            '给梁的模板结构的边角方
            If arrRule.Contains(btnUnOutCalcRule_BJF) Then
                girderModuleInterElem.colInterYZB = Me.colYZB
            End If

            '给梁的模板结构的单铝凸头碗
            If arrRule.Contains(btnUnOutCalcRule_DLTTW) Then
                ' The next three rules behave like the filtered ones above: a non-empty collection
                ' sends the beam down the mould path.
                girderModuleInterElem.colInterYZYTB = Me.colYZYTB
                If Not (girderModuleInterElem.colInterYZYTB Is Nothing) AndAlso girderModuleInterElem.colInterYZYTB.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If

            End If

            '给梁的模板结构的单铝凹头碗
            If arrRule.Contains(btnUnOutCalcRule_DLATW) Then
                girderModuleInterElem.colInterYZKTB = Me.colYZKTB
                If Not (girderModuleInterElem.colInterYZKTB Is Nothing) AndAlso girderModuleInterElem.colInterYZKTB.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If
            End If

            '给梁的模板结构的两铝凸头碗
            If arrRule.Contains(btnUnOutCalcRule_LLTTW) Then
                girderModuleInterElem.colInterYZLT = Me.colYZLT
                If Not (girderModuleInterElem.colInterYZLT Is Nothing) AndAlso girderModuleInterElem.colInterYZLT.Count > 0 Then
                    isNeedCalcGirderModel = True
                End If
            End If

        End If

        ' Shortcut path: the result becomes the gross area only, and every further deduction is
        ' left to CalcGirderMould.
        If isNeedCalcGirderModel = True AndAlso isAnGirder = False Then
            ' The remark is added only on this path, when height-based amounts are enabled and
            ' zcHeight exceeds CGCondition.
            If Me.isGirderAmountByHeight = True AndAlso zcHeight > CGCondition Then
                calcResult.remark += vbCrLf + " 该横梁已按柱高计算" + CTDbl(zcHeight) + "毫米"
            End If
            ' Dividing millimetres by 1000 gives metres. For width 200, height 500, length 6000
            ' this gives (0.2+2*0.5)*6 = 7.2.
            If isGirderInterTYTGWorkSubMould Then
                calcResult.formula = " S=(" + CTDbl(Me.width / 1000) + "+2*" + CTDbl(Me.height / 1000) + ")*" + _
                      CTDbl(Me.length / 1000)
                calcResult.result = ((2 * (Me.height / 1000) + Me.width / 1000) * _
                       (Me.length / 1000))
            Else
                ' With the same beam, only the two sides count: 2*0.5*6 = 6.0.
                calcResult.formula = " S=2*" + CTDbl(Me.height / 1000) + "*" + _
                                     CTDbl(Me.length / 1000)
                calcResult.result = (2 * (Me.height / 1000) * (Me.length / 1000))
            End If

            ' CalcGirderMould receives calcResult ByRef and may adjust the gross value written
            ' just above.
            CalcGirderMould(girderModuleInterElem, isGirderInterTWallWorkSubMould, _
                   isGirderInterTWallRoomWorkSubMould, isGirderInterTWallStairsWorkSubMould, _
                   isGirderInterTJCColMould, isGirderInterTYTGWorkSubMould, _
                   isGirderInterHDJCopWorkSubMould, countItem, calcResult)
            ' Leaving here skips both check-content calls at the end, which only the detailed path
            ' reaches.
            Exit Sub
        End If

        '求与柱的位置关系，得二个实体，具有梁侧面的面集合
        Dim girderSidesBoundModuleHJD() As GraphicsBlock = Nothing
        ' These bound arrays and collections start as Nothing and are handed to CalcHJDLen1 and
        ' CalcModulePoleWallArea before later steps read them; the Column and Wall collections are
        ' tied to side 0 and side 1 respectively.
        Dim girderSidesBoundModuleHJDColl_XianBGui As Collection = Nothing
        Dim girderSidesBoundModuleHJDColl_Column As Collection = Nothing
        Dim girderSidesBoundModuleHJDColl_Wall As Collection = Nothing
        Dim pointModuleHJDColl_Girder As Collection = Nothing
        ' length_hjd is a length in millimetres; the final result subtracts it from Me.length
        ' before multiplying by the side height.
        Dim length_hjd As Double = CalcHJDLen1(col_HJD, girderSidesBoundModuleHJD, girderSidesBoundModuleHJDColl_XianBGui, _
                                           pointModuleHJDColl_Girder, colEle)

        ' These accumulate deduction areas in square millimetres from CalcModulePoleWallArea; each
        ' appears once in the final subtraction and in the formula text.
        Dim ydjcMJ As Double = 0.0
        Dim txjcMJ As Double = 0.0
        Dim tjcMJ_KLQ As Double = 0.0
        Dim tjcMJ_KLQ_R As Double = 0.0
        Dim GMJ As Double = 0.0
        Dim GMJ_R As Double = 0.0
        Dim JMJ As Double = 0.0

        '求实体，做好标记
        Call CalcModulePoleWallArea(Me.curEle, girderSides, isGirderInterTYTGWorkSubMould, False, _
                                   isGirderInterTWallWorkSubMould, isGirderInterTWallRoomWorkSubMould, isGirderInterTWallStairsWorkSubMould, _
                                   isGirderInterTJCColMould, girderModuleInterElem.colInterYZL, col_KQZ, col_SubBoard, False, CGCondition, _
                                   zcDownHeight, _
                                   girderSidesBoundModuleHJD, txjcMJ, tjcMJ_KLQ, GMJ, _
                                   girderSidesBoundModuleHJDColl_XianBGui, girderSidesBoundModuleHJDColl_Column, girderSidesBoundModuleHJDColl_Wall, colEle, ydjcMJ, girderModuleInterElem.colInterYZQ, JMJ, girderModuleInterElem.colInterYZB, tjcMJ_KLQ_R, GMJ_R, girderModuleInterElem.colInterYZZ)

        '求横梁的顶部面积
        Dim topTop As Collection = Nothing
        ' Outputs of the top-area step: leftRightArea is taken from the length, topAreaTop is
        ' subtracted as an area, and topAreaRTypeModule is added back.
        Dim leftRightArea As Double
        Dim topAreaTop As Double
        Dim topArea As Double
        Dim topAreaRTypeModule As Double
        ' Runs before the side-face step, which reads the Column and Wall collections after
        ' AddParam has appended the topTop data to them.
        If isGirderMould Then
            Dim isHaveZhu As Boolean = False
            Call GetCrossGirderLengthArea2017_New(Me.curEle, girderSides, isGirderInterTYTGWorkSubMould, isHaveZhu, girderSidesBoundModuleHJD, _
                                        girderSidesBoundModuleHJDColl_Column, girderSidesBoundModuleHJDColl_Wall, col_SubBeam, _
                                        leftRightArea, topAreaTop, topArea, topTop, topAreaRTypeModule, 0, colEle)
            ' The same topTop goes into all three bound collections so the side and bottom steps
            ' see it whichever collection they read.
            Call AddParam(girderSidesBoundModuleHJDColl_XianBGui, topTop)
            Call AddParam(girderSidesBoundModuleHJDColl_Column, topTop)
            Call AddParam(girderSidesBoundModuleHJDColl_Wall, topTop)
        End If

        '求凸出部分的面积，类似横梁
        Dim crossLeftRightArea As Double
        ' Counterparts of the top-area outputs used by the non-mould branch of the final formula;
        ' crossTopArea is subtracted from the length, not as an area.
        Dim crossTopArea As Double
        Dim crossTopAddArea As Double
        ' Only when isGirderMould is False and the cross-beam rule raised its flag; otherwise
        ' these stay zero.
        If Not isGirderMould Then
            If isGirderInterTJCBeamMould Then
                Dim cointainer_property As New ElementArray
                Dim containter_faces As New ElementArray
                Dim colLength As Collection = Nothing
                Dim crossTopAreaTop As Double
                Dim endTopAreaTop As Double

                ' GetCrossGirderLength fills the containers and colLength that SubEndPointGirder
                ' then uses to adjust crossTopArea and crossLeftRightArea at the beam ends, so
                ' this order is required.
                Call GetCrossGirderLength(col_SubBeam, girderSides, isGirderInterTYTGWorkSubMould, _
                                          girderSidesBoundModuleHJDColl_Column, girderSidesBoundModuleHJDColl_Wall, _
                                          girderSidesBoundModuleHJD, crossLeftRightArea, crossTopArea, cointainer_property, _
                                          containter_faces, topTop, crossTopAreaTop, crossTopAddArea, colLength, colEle)
                Call SubEndPointGirder(Me.curEle, girderSidesBoundModuleHJD, cointainer_property, containter_faces, _
                                 crossTopArea, crossLeftRightArea, endTopAreaTop, topTop, colLength, colEle)
                Call AddParam(girderSidesBoundModuleHJDColl_XianBGui, topTop)
                Call AddParam(girderSidesBoundModuleHJDColl_Column, topTop)
                Call AddParam(girderSidesBoundModuleHJDColl_Wall, topTop)
            End If
        End If

        ' QZAreas is accumulated by both side calls and by the bottom call, then added to both top
        ' terms below.
        Dim QZAreas As Double = 0.0
        Dim ydjcMjGAME As Double
        Dim txjcMjGAME As Double
        Dim tjcMjKLQAME As Double
        Dim tjcMjKLQ_RAME As Double
        Dim GAME As Double

        '计算横梁2个侧面的工程量
        Dim mlbMJGirder1 As Double
        ' With girderSides Nothing, mlbMJGirder1 stays 0 and no side deduction is made.
        If girderSides IsNot Nothing Then
            ' Side 0 is checked against the Column bound collection; the deduction area and the
            ' GAME-suffixed accumulators are returned through the arguments.
            mlbMJGirder1 += GetGirderSideSubModule(Me.curEle, girderSides(0), xs, col_FloorFinishedElevation, col_StairsLanding, _
                                                      colParallelGirder, colParallelGirderParam, _
                                                       girderSidesBoundModuleHJDColl_Column, col_BoardProtectLayer, col_YX_Param, col_LJY_Param, _
                                                       col_YP, False, QZAreas, ydjcMjGAME, txjcMjGAME, tjcMjKLQAME, _
                                                       tjcMjKLQ_RAME, GAME, colEle)
            ' Side 1 is checked against the Wall bound collection and adds to the same
            ' accumulators as side 0.
            mlbMJGirder1 += GetGirderSideSubModule(Me.curEle, girderSides(1), xs, col_FloorFinishedElevation, col_StairsLanding, _
                                                       colParallelGirder, colParallelGirderParam, _
                                                       girderSidesBoundModuleHJDColl_Wall, col_BoardProtectLayer, col_YX_Param, col_LJY_Param, col_YP, False, _
                                                       QZAreas, ydjcMjGAME, txjcMjGAME, tjcMjKLQAME, tjcMjKLQ_RAME, GAME, colEle)
        End If
        ' The bottom deduction is added to tjcMjKLQ_RAME and applies only when the gross area
        ' includes the bottom width.
        If isGirderInterTYTGWorkSubMould Then
            '求实体的底部面模板面积
            tjcMjKLQ_RAME += GetGirderBottomSubArea(col_LJY, _
                                                  girderSidesBoundModuleHJDColl_XianBGui, col_FloorFinishedElevation, _
                                                  colParallelGirderParam, colParallelGirderParam, QZAreas, mlbMJGirder1, colEle)
        End If

        ' QZAreas goes into both top terms because only one of them is used, depending on which
        ' branch of the final formula runs.
        topAreaTop += QZAreas
        crossTopAddArea += QZAreas

        ' Remains 0 unless the polygon mould step below runs; it is added to the result.
        Dim MBArea As Double = 0.0

        '求冲天楼梯的面积
        If isGirderInterHDJCopWorkSubMould Then
            MBArea = 0.0
            Dim lCjLenArea As Double = 0.0
            Dim lCjArea As Double = 0.0
            Dim listSubject As Collection = Nothing
            Dim listPropertyBrep As Face = Nothing
            Dim lCjTopSideArea As Double = 0.0
            Dim lCjTopArea As Double = 0.0
            Dim listGirderFace As New List(Of Face)
            Dim ccolEle As New Collection
            ' First collects the face data of the beam (listSubject, listPropertyBrep,
            ' listGirderFace) from listSideFace; the intersect-area call then uses listSubject and
            ' listPropertyBrep to compute MBArea.
            Call GetPolygonGirderMBLength(PubModule.m_app, Me.curEle, _
                                                 lCjLenArea, 0, lCjArea, listSubject, _
                                                    listPropertyBrep, lCjTopSideArea, lCjTopArea, listSideFace, listGirderFace)
            Dim ifusePart As Boolean = False
            Call GetPolygonGirderIntersectMouldArea2(curEle, _
                                          isGirderInterTWallWorkSubMould, isGirderInterTWallRoomWorkSubMould, isGirderInterTWallStairsWorkSubMould, _
                                          isGirderInterTJCColMould, isGirderInterHDJCopWorkSubMould, listSubject, girderModuleInterElem, isGirderInterTYTGWorkSubMould, _
                                          listPropertyBrep, MBArea, colEle, countItem, ifusePart)
        End If

        ' Areas are in square millimetres, so the result divides by 1000 twice. With height 500,
        ' length 6000, leftRightArea 300, topAreaTop 100000 and all else zero: (500*2*(6000-300) -
        ' 100000)/1e6 = 5.6.
        If isGirderMould Then
            ' When isAnGirder is True, formula and result are left unchanged here, but both
            ' check-content calls still run.
            If Not isAnGirder Then
                ' The formula string and the numeric result are built separately, so any term
                ' added to one must be added to the other by hand.
                If isGirderInterTYTGWorkSubMould Then
                    calcResult.formula = " S=(" + CTDbl(Me.width / 1000) + "+2*" + CTDbl(Me.height / 1000) + ")*" _
                                             + CTDbl(Me.length / 1000) + "-" + CTDbl(length_hjd / 1000) + "-" _
                         + CTDbl(leftRightArea / 1000) + "-" + CTDbl(topAreaTop / 1000 / 1000) _
                        + "-" + CTDbl(mlbMJGirder1 / 1000 / 1000) _
                        + "-" + CTDbl(GMJ_R / 1000 / 1000) + "-" + CTDbl(txjcMJ / 1000 / 1000) + "-" + CTDbl(ydjcMJ / 1000 / 1000) _
                        + "-" + CTDbl(tjcMJ_KLQ_R / 1000 / 1000) + "-" + CTDbl(JMJ / 1000 / 1000) _
                        + "-" + CTDbl(tjcMJ_KLQ / 1000 / 1000) + "-" + CTDbl(GMJ / 1000 / 1000) _
                        + "+" + CTDbl(topAreaRTypeModule / 1000 / 1000) _
                        + "-" + CTDbl(ydjcMjGAME / 1000 / 1000) + "-" + CTDbl(tjcMjKLQAME / 1000 / 1000) _
                        + "-" + CTDbl(txjcMjGAME / 1000 / 1000) + "-" + CTDbl(GAME / 1000 / 1000) _
                        + "-" + CTDbl(tjcMjKLQ_RAME / 1000 / 1000) + "+" + CTDbl(MBArea / 1000 / 1000)
                    ' Width is included because this flag also added the bottom face;
                    ' leftRightArea and length_hjd shorten the length before the multiply.
                    calcResult.result = ((Me.width + Me.height * 2) * (Me.length - leftRightArea - length_hjd) + _
                                          MBArea + topAreaRTypeModule - GMJ_R - txjcMJ - ydjcMJ - tjcMJ_KLQ_R - JMJ - topAreaTop - _
                                         mlbMJGirder1 - tjcMJ_KLQ - GMJ - ydjcMjGAME - tjcMjKLQAME - txjcMjGAME - GAME - tjcMjKLQ_RAME) / 1000 / 1000
                Else
                    calcResult.formula = " S=" + CTDbl(Me.height / 1000) + "*2*" _
                                         + CTDbl(Me.length / 1000) + "-" + CTDbl(length_hjd / 1000) + "-" _
                         + CTDbl(leftRightArea / 1000) + "-" + CTDbl(topAreaTop / 1000 / 1000) _
                        + "-" + CTDbl(mlbMJGirder1 / 1000 / 1000) _
                        + "-" + CTDbl(GMJ_R / 1000 / 1000) + "-" + CTDbl(txjcMJ / 1000 / 1000) + "-" + CTDbl(ydjcMJ / 1000 / 1000) _
                        + "-" + CTDbl(tjcMJ_KLQ_R / 1000 / 1000) + "-" + CTDbl(JMJ / 1000 / 1000) _
                        + "-" + CTDbl(tjcMJ_KLQ / 1000 / 1000) + "-" + CTDbl(GMJ / 1000 / 1000) _
                        + "+" + CTDbl(topAreaRTypeModule / 1000 / 1000) _
                        + "-" + CTDbl(ydjcMjGAME / 1000 / 1000) + "-" + CTDbl(tjcMjKLQAME / 1000 / 1000) _
                        + "-" + CTDbl(txjcMjGAME / 1000 / 1000) + "-" + CTDbl(GAME / 1000 / 1000) _
                        + "-" + CTDbl(tjcMjKLQ_RAME / 1000 / 1000) + "+" + CTDbl(MBArea / 1000 / 1000)

                    ' Same deductions as above, but only the two side faces form the gross area.
                    calcResult.result = (Me.height * 2 * (Me.length - leftRightArea - length_hjd) + _
                                          MBArea + topAreaRTypeModule - GMJ_R - txjcMJ - ydjcMJ - tjcMJ_KLQ_R - JMJ - topAreaTop - _
                                         mlbMJGirder1 - tjcMJ_KLQ - GMJ - ydjcMjGAME - tjcMjKLQAME - txjcMjGAME - GAME - tjcMjKLQ_RAME) / 1000 / 1000
                End If
            End If


        Else
            ' This branch uses the cross outputs: crossLeftRightArea and crossTopArea shorten the
            ' length, and crossTopAddArea (including QZAreas) replaces topAreaTop.
            If Not isAnGirder Then
                If isGirderInterTYTGWorkSubMould Then
                    calcResult.formula = " S=(" + CTDbl(Me.width / 1000) + "+2*" + CTDbl(Me.height / 1000) + ")*" _
                       + CTDbl(Me.length / 1000) + "-" + CTDbl(length_hjd / 1000) + "-" _
                  + CTDbl(crossLeftRightArea / 1000) + "-" + CTDbl(crossTopArea / 1000) _
                        + "-" + CTDbl(mlbMJGirder1 / 1000 / 1000) _
                        + "-" + CTDbl(GMJ_R / 1000 / 1000) + "-" + CTDbl(txjcMJ / 1000 / 1000) + "-" + CTDbl(ydjcMJ / 1000 / 1000) _
                        + "-" + CTDbl(tjcMJ_KLQ_R / 1000 / 1000) + "-" + CTDbl(JMJ / 1000 / 1000) _
                        + "-" + CTDbl(tjcMJ_KLQ / 1000 / 1000) + "-" + CTDbl(GMJ / 1000 / 1000) _
                        + "+" + CTDbl(topAreaRTypeModule / 1000 / 1000) + "-" + CTDbl(crossTopAddArea / 1000 / 1000) _
                        + "-" + CTDbl(ydjcMjGAME / 1000 / 1000) + "-" + CTDbl(tjcMjKLQAME / 1000 / 1000) _
                        + "-" + CTDbl(txjcMjGAME / 1000 / 1000) + "-" + CTDbl(GAME / 1000 / 1000) _
                        + "-" + CTDbl(tjcMjKLQ_RAME / 1000 / 1000) + "+" + CTDbl(MBArea / 1000 / 1000)
                    ' Example with width 200, height 500, length 6000, crossTopArea 500 and all
                    ' else zero: (1200*5500)/1e6 = 6.6.
                    calcResult.result = ((Me.width + Me.height * 2) * (Me.length - crossLeftRightArea - crossTopArea - length_hjd) + _
                                         MBArea + topAreaRTypeModule - GMJ_R - txjcMJ - ydjcMJ - tjcMJ_KLQ_R - JMJ - crossTopAddArea - _
                                         mlbMJGirder1 - tjcMJ_KLQ - GMJ - ydjcMjGAME - tjcMjKLQAME - txjcMjGAME - GAME - tjcMjKLQ_RAME) / 1000 / 1000
                Else
                    calcResult.formula = " S=" + CTDbl(Me.height / 1000) + "*2*" _
                       + CTDbl(Me.length / 1000) + "-" + CTDbl(length_hjd / 1000) + "-" _
                   + CTDbl(crossLeftRightArea / 1000) + "-" + CTDbl(crossTopArea / 1000) _
                        + "-" + CTDbl(mlbMJGirder1 / 1000 / 1000) _
                        + "-" + CTDbl(GMJ_R / 1000 / 1000) + "-" + CTDbl(txjcMJ / 1000 / 1000) + "-" + CTDbl(ydjcMJ / 1000 / 1000) _
                        + "-" + CTDbl(tjcMJ_KLQ_R / 1000 / 1000) + "-" + CTDbl(JMJ / 1000 / 1000) _
                        + "-" + CTDbl(tjcMJ_KLQ / 1000 / 1000) + "-" + CTDbl(GMJ / 1000 / 1000) _
                        + "+" + CTDbl(topAreaRTypeModule / 1000 / 1000) + "-" + CTDbl(crossTopAddArea / 1000 / 1000) _
                        + "-" + CTDbl(ydjcMjGAME / 1000 / 1000) + "-" + CTDbl(tjcMjKLQAME / 1000 / 1000) _
                        + "-" + CTDbl(txjcMjGAME / 1000 / 1000) + "-" + CTDbl(GAME / 1000 / 1000) _
                        + "-" + CTDbl(tjcMjKLQ_RAME / 1000 / 1000) + "+" + CTDbl(MBArea / 1000 / 1000)
                    ' Same as above without the bottom width: with height 500 the example becomes
                    ' (1000*5500)/1e6 = 5.5.
                    calcResult.result = (Me.height * 2 * (Me.length - crossLeftRightArea - crossTopArea - length_hjd) + _
                                         MBArea + topAreaRTypeModule - GMJ_R - txjcMJ - ydjcMJ - tjcMJ_KLQ_R - JMJ - crossTopAddArea - _
                                         mlbMJGirder1 - tjcMJ_KLQ - GMJ - ydjcMjGAME - tjcMjKLQAME - txjcMjGAME - GAME - tjcMjKLQ_RAME) / 1000 / 1000
                End If
            End If


        End If

        ' Runs after the result is set and receives colEle as filled by every helper in the
        ' detailed path, together with the beam's side faces and current type.
        Call GetDedectionsCheckContent(listSideFace, colEle, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

        ' The polygon mould flag is passed along so this check can reflect whether that step ran.
        Call GetSideFaceCheckContent(False, isGirderInterHDJCopWorkSubMould, Nothing, calcResult)
    End Sub

#End Region

End Class
