' Works out the measured area of the current board element (curEle) and writes both a readable
' formula and a numeric result into calcResult. The rule list arrRule chooses which class-level
' collections of neighbouring elements are gathered into one BoardInterElem. That object then
' drives one of two deduction schemes. The first is an aggregate scheme for a standard board whose
' coefficient is 1 and which has no filtered intersections; it sums deductions in square
' millimetres from several helpers. The second is a face-based scheme that subtracts per-category
' areas, in square metres, returned by GetIntersectModule. An optional slab-edge block is then
' added on top. The method relies on shared class state such as curEle, Ply, CurGraphy and the
' element collections, and every helper also fills the shared colInterModule, which is later used
' for the check content.
Imports System.Runtime.InteropServices
Imports Autodesk.Internal.InfoCenter
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.IFC
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Windows
Imports CadLib.CAD2DCS
Imports CadLib.CADCommand
Imports CadLib.CADOperation
Imports CadLib.CADShape
Imports CadLib.Primitive
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports MathLib
Imports NPOI.OpenXmlFormats.Dml
Imports System.Data.SqlClient
Imports CommonLib.CommonOper
Imports System.Security.Cryptography
Imports CadLib.CADGraphy
Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Areas passed as Double are in square millimetres for area and in square metres for
    ''' bottomArea. sideArea, holeSideArea, slabBottomArea and slabSideArea arrive as text and are
    ''' parsed with CDbl, so they must hold numeric text. mbHoleCondition and mbPoleCondition are
    ''' thresholds in square metres and are scaled by 1000*1000 before being compared with
    ''' millimetre areas. calcResult is ByRef and receives formula, result and remark text.
    ''' </summary>
    Public Sub CalcBoardGDArea(ByVal curSolid As Solid, ByVal holeSolid As Solid, ByVal area As Double, ByVal tempAreastr As String, ByVal len As Double, ByVal isStander As Boolean, ByVal xs As Double, ByVal IsMultiDraw As Boolean, ByVal bottomArea As Double, ByVal listBottomFace As List(Of Face), ByVal sideArea As String, ByVal listSideFace As List(Of Face), ByVal holeSideArea As String, ByVal listHoleSideFace As List(Of Face), ByVal slabSolid As Solid, ByVal slabBottomArea As String, ByVal listSlabBottomFace As List(Of Face), ByVal slabSideArea As String, ByVal listSlabSideFace As List(Of Face), ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal colEndCrossGirder As Collection, ByVal colJSJParam As Collection, ByVal colJSJHoleParam As Collection, ByVal colDGParam As Collection, ByVal mbPoleCondition As Double, ByVal mbHoleCondition As Double, ByVal zcHeightCondition As Double, ByVal PlyCondition As Double, ByVal cgAreaMethod As CalcMethod, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Nothing is computed unless the height exceeds its limit, or the height is below it and
        ' the thickness exceeds its own limit. The comparisons are strict, so a zcHeight exactly
        ' equal to zcHeightCondition leaves calcResult untouched. For example, a limit of 3.6 with
        ' zcHeight 3.6 skips the whole method.
        If zcHeight > zcHeightCondition Or (zcHeight < zcHeightCondition And Ply > PlyCondition) Then
            ' The board height is prepended to the remark only when the class-level
            ' isBoardAmountByHeight switch is on.
            If isBoardAmountByHeight = True Then
                calcResult.remark &= "板高" & CTDbl(zcHeight) & "，"
            End If
            ' interElem collects every neighbour collection selected by the rules. Each helper
            ' below reads from it, so it must be filled before either deduction scheme runs.
            Dim interElem As New BoardInterElem
            ' A non-empty filtered intersection sets this flag, and the flag forces the face-based
            ' scheme at the aggregate/face choice below.
            Dim hasInterFlag As Boolean = False
            Dim colKPOle1 As Collection = Nothing
            Dim colQPOle1 As Collection = Nothing
            Dim colLGirder1 As Collection = Nothing
            Dim colCGirder1 As Collection = Nothing
            Dim colKGirder1 As Collection = Nothing
            Dim colDGirder1 As Collection = Nothing
            Dim hasJSJ As Boolean = False
            ' This starts out as the hole-side well parameters and is replaced by colJSJParam only
            ' when the well rule is present.
            Dim colJsjParam1 As Collection = colJSJHoleParam
            Dim colDGParam1 As Collection = Nothing
            Dim hasHole As Boolean = False
            Dim isBoardSeparateHole As Boolean = False
            Dim hasSlabEdge As Boolean = False
            Dim hasBeam As Boolean = False
            Dim hasGirder As Boolean = False
            ' Each rule name in arrRule switches on one category. A missing or empty rule list
            ' leaves every collection Nothing, every flag False, and no deductions beyond the side
            ' and hole terms.
            If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then '用于依次进行分类扣减
                If arrRule.Contains("框架柱") Then  '框架柱
                    colKPOle1 = colKPole
                End If
                If arrRule.Contains("构造柱") Then '构造柱
                    colQPOle1 = colQPole
                End If
                If arrRule.Contains("砖墙") Then '砖墙
                    ' The wall category is narrowed with FilterIntersectElement against curEle.
                    ' Only a non-empty result sets hasInterFlag, so an empty filter result keeps
                    ' the aggregate scheme available.
                    interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
                If arrRule.Contains("门头线") Then '门头线
                    interElem.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                    If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
                If arrRule.Contains("挑檐") Then '挑檐
                    interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
                ' The ground-level and below-zero countertop rules share one collection, so either
                ' rule name enables it.
                If arrRule.Contains("台面") OrElse arrRule.Contains("正负零以下台面") Then  '台面
                    interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
                If arrRule.Contains("水磨石") Then '水磨石
                    interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
                If arrRule.Contains("挡冷") OrElse arrRule.Contains("正负零以下挡冷") Then '挡冷
                    interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
                If arrRule.Contains("栏板") Then '栏板
                    interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                    If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
                ' The categories from here down to the side rules take the whole class collection
                ' without filtering, and they never set hasInterFlag.
                If arrRule.Contains("沉降带") Then '沉降带
                    interElem.colInterHJD = colHJD
                End If
                ' The pit rule hands over three board collections at once. colInterBoard is also
                ' the input to the overlap deduction in GetBoardOverAreaByEntity.
                If arrRule.Contains("机坑") Then '机坑
                    interElem.colInterBoard = colFloor
                    interElem.colInterBoard1 = colCrossBoard1
                    interElem.colInterBoard2 = colCrossBoard2
                End If
                ' hasHole enables GetBoardHoleArea in the aggregate scheme. When it is False, any
                ' hole area gathered there is discarded further down.
                If arrRule.Contains("门窗洞") Then '门窗洞
                    hasHole = True
                    interElem.holeSolid = holeSolid
                End If
                If arrRule.Contains("填充墙") Then '填充墙
                    interElem.colInterTWall = colTwall
                End If
                ' Each of the four beam rules sets hasBeam. Without hasBeam the girder deduction
                ' (accumulator 2) is zeroed after CalcGirderAndTWallArea.
                If arrRule.Contains("梁") Then '梁
                    colLGirder1 = colLGirder
                    hasBeam = True
                End If
                If arrRule.Contains("圈梁") Then '梁
                    colCGirder1 = colCGirder
                    hasBeam = True
                End If
                If arrRule.Contains("过梁") Then '梁
                    colKGirder1 = colKGirder
                    hasBeam = True
                End If
                If arrRule.Contains("吊梁") Then '梁
                    colDGirder1 = colDGirder
                    hasBeam = True
                End If
                ' isBoardSeparateHole adds the hole side faces in the face-based scheme. In the
                ' aggregate scheme it keeps the hole dimension text and the thickness add-back,
                ' and it allows the extra hole-side module pass.
                If arrRule.Contains("单侧结算附加") Then
                    isBoardSeparateHole = True
                End If
                ' hasSlabEdge adds the side faces and side area to both the main result and the
                ' slab-edge block.
                If arrRule.Contains("两侧扣减") Then
                    hasSlabEdge = True
                End If
                If arrRule.Contains("料架眼") Then '料架眼
                    interElem.colInterLJY = colLJY
                End If
                ' The well rule swaps in the general well parameters. Without it, the well
                ' deduction from the aggregate scheme is folded into the hole area instead of
                ' being listed on its own.
                If arrRule.Contains("集水井") Then '集水井
                    hasJSJ = True
                    colJsjParam1 = colJSJParam
                    interElem.colInterJsj = colJSJ
                End If
                If arrRule.Contains("吊柜") Then '吊柜
                    colDGParam1 = colDGParam
                    interElem.colInterDG = colDG
                End If
                ' hasGirder is what triggers the slab-edge block after the main calculation. That
                ' block also runs after the aggregate scheme.
                If arrRule.Contains("板边扣减") Then '板边
                    hasGirder = True
                    interElem.colInterSlabEdge = colSlabEdge1
                    interElem.colInterSlabEdge2 = colSlabEdge2
                    interElem.colInterSlabEdge3 = colSlabEdge3
                End If
                '框架柱、构造柱合并
                AddTwoCollection(colKPOle1, colQPOle1, interElem.colInterPole)
                '所有梁用一个
                AddTwoCollection(colLGirder1, colCGirder1, interElem.colInterGirder)
                ' All four beam kinds end up in the single colInterGirder collection, through two
                ' merges into the same target.
                AddTwoCollection(colKGirder1, colDGirder1, interElem.colInterGirder)
                If arrRule.Contains("上侧") Then '上侧
                    interElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains("左侧") Then '左侧
                    interElem.colInterYZL = colYZL
                End If
                If arrRule.Contains("右侧") Then '右侧
                    ' Both the right-side and upper-right-side rules copy into colInterYZQ, so
                    ' their elements are deducted as one category.
                    CopyCollection(colYZQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains("右上侧") Then '右上侧
                    CopyCollection(colYZNEQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains("下侧") Then '下侧
                    interElem.colInterYZB = colYZB
                End If
                ' These three upper-side categories are taken unfiltered but still set
                ' hasInterFlag when non-empty, which pushes the board into the face-based scheme.
                If arrRule.Contains("上侧台面") Then '上侧台面
                    interElem.colInterYZYTB = colYZYTB
                    If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
                If arrRule.Contains("上侧边跨开台面") Then  '上侧边跨开台面
                    interElem.colInterYZKTB = colYZKTB
                    If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
                If arrRule.Contains("上侧料台") Then '上侧料台
                    interElem.colInterYZLT = colYZLT
                    If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                        hasInterFlag = True
                    End If
                End If
            End If
            ' Every helper below appends into this shared collection. GetDedectionsCheckContent
            ' reads it at the end, so it must live across both schemes.
            Dim colInterModule As New Collection
            ' The aggregate scheme runs only for a standard board with no flagged intersections
            ' and a coefficient within 0.0001 of 1. Every other case falls through to the
            ' face-based scheme.
            If isStander = True AndAlso hasInterFlag = False AndAlso Math.Abs(xs - 1) < 0.0001 Then
                Dim boardSideAreaStr As String = ""
                Dim boardSideAreaCs As String = ""
                Dim boardSideArea As Double = 0
                ' The side area is computed only under the two-sided rule. It is added to the
                ' result whatever its size, but the formula text is built only when it exceeds 1
                ' square millimetre.
                If hasSlabEdge = True Then
                    Dim yzlCs As String = ""
                    boardSideArea = GetBoardSideArea(curEle, interElem.colInterYZL, interElem.colInterGirder, xs, interElem.colInterBoard, interElem.colInterPole, interElem.colInterTWall, interElem.colInterHJD, interElem.colInterSlabEdge, yzlCs, boardSideAreaCs, colInterModule, interElem.colInterYZQ, interElem.colInterYZB, interElem.colInterYZZ)
                    If boardSideArea > 1 Then
                        boardSideAreaStr = "加上两侧面积" & CTDbl(len / 1000) & "*" & CTDbl(boardPly / 1000) &
                                           "*" & yzlCs & ")"
                    End If
                End If

                Dim colHoleIntersectModule As Collection = Nothing
                Dim colGirderInterModule As Collection = Nothing
                Dim holeIntersectAreaCs As String = "" '孔洞面积长乘宽
                Dim yzzModuleArea As Double = 0
                Dim yzlModuleArea As Double = 0
                Dim yzqModuleArea As Double = 0
                Dim yzneqModuleArea As Double = 0
                Dim yzbModuleArea As Double = 0
                ' The numbered accumulators follow the category mapping shown by the module
                ' additions further down: 1 poles, 2 girders, 3 wells, 4 hanging cabinets, 5 LJY,
                ' 6 slab edges, 7 infill walls, 8 HJD. All are in square millimetres.
                Dim boardHoleIntersectModuleArea1 As Double = 0
                Dim boardHoleIntersectModuleArea2 As Double = 0
                Dim boardHoleIntersectModuleArea3 As Double = 0
                Dim boardHoleIntersectModuleArea4 As Double = 0
                Dim boardHoleIntersectModuleArea5 As Double = 0
                Dim boardHoleIntersectModuleArea6 As Double = 0
                Dim boardHoleIntersectModuleArea7 As Double = 0
                Dim boardHoleIntersectModuleArea8 As Double = 0

                Dim holeAreaMianJi As Double = 0 '孔洞面积-面积模式
                Dim holeAreaByPly As Double = 0

                ' The returned hole area is in square millimetres and is compared with
                ' mbHoleCondition*1000*1000. The second output times Ply is rounded through CTDbl
                ' and parsed back. It is added back into the result later, but only under the
                ' separate-hole rule.
                If hasHole = True Then
                    holeIntersectAreaCs = ""
                    Dim holeAreaStr1 As Double = 0
                    holeAreaMianJi = GetBoardHoleArea(m_doc, m_app, curEle, mbHoleCondition, CurGraphy, colHoleIntersectModule, _
                                                  holeIntersectAreaCs, holeAreaStr1)
                    holeAreaByPly = CDbl(CTDbl(holeAreaStr1 * Ply))
                End If
                ' This fills the side accumulators and the numbered accumulators ByRef. The pole
                ' threshold is passed in square millimetres, and the girder and infill-wall module
                ' collections come back for the overlap step.
                CalcGirderAndTWallArea(interElem.colInterYZL, interElem.colInterPole, interElem.colInterHJD, interElem.colInterGirder, _
                                       interElem.colInterTWall, interElem.colInterLJY, interElem.colInterSlabEdge, colJsjParam1, colDGParam1, hasBeam, _
                                        colHoleIntersectModule, xs, colEndCrossGirder, mbPoleCondition * 1000 * 1000, _
                                        yzlModuleArea, boardHoleIntersectModuleArea1, boardHoleIntersectModuleArea8, _
                                        boardHoleIntersectModuleArea2, boardHoleIntersectModuleArea7, boardHoleIntersectModuleArea5, _
                                        boardHoleIntersectModuleArea6, boardHoleIntersectModuleArea3, boardHoleIntersectModuleArea4, _
                                        colGirderInterModule, colInterModule, yzqModuleArea, interElem.colInterYZQ, _
                                        yzbModuleArea, interElem.colInterYZB, yzneqModuleArea, _
                    yzzModuleArea, interElem.colInterYZZ)

                ' Without a beam rule, or with an empty merged girder collection, the girder
                ' deduction is dropped even if the helper produced one.
                If hasBeam = False OrElse interElem.colInterGirder.Count = 0 Then
                    boardHoleIntersectModuleArea2 = 0
                End If
                Dim colAllInterModule As Collection = Nothing
                ' The hole and girder modules are merged so that GetBoardOverAreaByEntity can take
                ' them into account when measuring board overlap.
                AddTwoCollection(colHoleIntersectModule, colGirderInterModule, colAllInterModule)
                Dim allBoardModule As BoardModuleInfo
                ' The extra pass over the hole side faces happens only when the separate-hole rule
                ' is on and the hole exceeds the threshold. GetIntersectModule reports square
                ' metres, so each category is scaled by 1000*1000 before being added to the
                ' matching accumulator.
                If isBoardSeparateHole And holeAreaMianJi > mbHoleCondition * 1000 * 1000 Then
                    allBoardModule = Nothing
                    allBoardModule = GetIntersectModule(curEle, _
                                                        listHoleSideFace, interElem, colInterModule, countItem)

                    yzzModuleArea += allBoardModule.interYZZModule * 1000 * 1000
                    yzlModuleArea += allBoardModule.interYZLModule * 1000 * 1000
                    yzqModuleArea += allBoardModule.interYZQModule * 1000 * 1000
                    yzneqModuleArea += allBoardModule.interYZNEQModule * 1000 * 1000
                    yzbModuleArea += allBoardModule.interYZBModule * 1000 * 1000
                    boardHoleIntersectModuleArea1 += allBoardModule.interPoleModule * 1000 * 1000
                    boardHoleIntersectModuleArea8 += allBoardModule.interHJDModule * 1000 * 1000
                    boardHoleIntersectModuleArea3 += allBoardModule.interJSJModule * 1000 * 1000
                    boardHoleIntersectModuleArea4 += allBoardModule.interDGModule * 1000 * 1000
                    boardHoleIntersectModuleArea2 += allBoardModule.interGirderModule * 1000 * 1000
                    boardHoleIntersectModuleArea7 += allBoardModule.interTWallModule * 1000 * 1000
                    boardHoleIntersectModuleArea5 += allBoardModule.interLJYModule * 1000 * 1000
                    boardHoleIntersectModuleArea6 += allBoardModule.interSlabEdgeModule * 1000 * 1000
                End If

                ' Without the separate-hole rule, neither the hole dimension text nor the
                ' thickness add-back reaches the formula or the result.
                If isBoardSeparateHole = False Then
                    holeIntersectAreaCs = ""
                    holeAreaByPly = 0
                End If

                ' The order matters here. The well area is first moved into holeAreaMianJi and
                ' then zeroed, and the hasHole check below can discard it. For example, with no
                ' well rule, hasHole True and a well area of 2,000,000, the hole area grows by 2
                ' square metres. With hasHole False that amount disappears from the result.
                If hasJSJ = False Then
                    holeAreaMianJi += boardHoleIntersectModuleArea3
                    boardHoleIntersectModuleArea3 = 0
                End If

                If hasHole = False Then
                    holeAreaMianJi = 0
                End If
                Dim boardOverArea As Double
                Dim overLapArea As Double = 0
                ' The overlap with the boards selected by the pit rule is measured in square
                ' millimetres and deducted directly.
                boardOverArea = GetBoardOverAreaByEntity(curEle, CurGraphy, interElem.colInterBoard, colAllInterModule, False, 0, overLapArea, colInterModule)
                If zcHeight > zcHeightCondition Or (zcHeight < zcHeightCondition And Ply > PlyCondition) Then
                    ' Elements that are not floors bypass all deductions computed above and return
                    ' early. This means the slab-edge block and the face check content are never
                    ' reached for them.
                    If Not TypeOf curEle Is Floor Then
                        If TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                            ' For a footprint or extrusion roof, the area is volume divided by
                            ' thickness, converted from feet. For example, 10 cubic metres over
                            ' 0.2 metres gives 50 square metres. The class-level Ply is
                            ' overwritten with the roof thickness as a side effect.
                            Dim roofVolume As Double = curEle.Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048
                            Ply = curEle.Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM).AsDouble * 0.3048
                            Dim roofArea As Double = CDbl(IIf(Ply = 0, 0, roofVolume / Ply))
                            calcResult.formula = "板面积=" & CTDbl(roofArea)
                            calcResult.result = roofArea
                        Else
                            ' Other non-floor elements use the total surface area of their
                            ' extracted solid, converted from square feet.
                            Dim surfaceArea As Double = CalcGeometry3D.ExtraSolid(curEle).SurfaceArea * 0.3048 * 0.3048
                            calcResult.formula = "板面积=" & CTDbl(surfaceArea)
                            calcResult.result = surfaceArea
                        End If
                        GetDedectionsCheckContent(curEle, colInterModule, MemoryProperDataClass.CurType, countItem, calcResult)
                        Return
                    End If
                    If TypeOf curEle Is Floor Then
                        ' A floor in multi-draw mode takes the host's computed area as it stands
                        ' and skips every deduction.
                        If IsMultiDraw = True Then
                            Dim cha = curEle.Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048
                            calcResult.formula = "板面积=" & CTDbl(cha)
                            calcResult.result = cha
                            GetDedectionsCheckContent(curEle, colInterModule, MemoryProperDataClass.CurType, countItem, calcResult)
                            Return
                        End If
                    End If

                    ' The hole is deducted only above the threshold. For example, with
                    ' mbHoleCondition 0.3 the limit is 300,000 square millimetres, so a 250,000
                    ' hole goes to the branch below, which never subtracts holeAreaMianJi.
                    If holeAreaMianJi > mbHoleCondition * 1000 * 1000 Then
                        '保留有含有开洞的
                        If Math.Abs(xs - 1) < 0.00001 Then
                            calcResult.formula = "实体面积=" & tempAreastr & "-" & CTDbl(holeAreaMianJi / 1000 / 1000) &
                                                 "-" & CTDbl(boardOverArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzzModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzlModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzqModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzneqModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzbModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea2 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea8 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea1 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea7 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea3 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea4 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea5 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea6 / 1000 / 1000) &
                                                 boardSideAreaStr & holeIntersectAreaCs
                        Else
                            calcResult.formula = "实体面积=" & tempAreastr & "-" & CTDbl(holeAreaMianJi / 1000 / 1000) &
                                                 "-" & CTDbl(boardOverArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzzModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzlModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzqModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzneqModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(yzbModuleArea / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea2 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea8 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea1 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea7 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea3 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea4 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea5 / 1000 / 1000) &
                                                 "-" & CTDbl(boardHoleIntersectModuleArea6 / 1000 / 1000) &
                                                 holeIntersectAreaCs &
                                                 "*" & CTDbl(xs) & boardSideAreaCs
                        End If
                        ' The deductions are subtracted in square millimetres, the thickness hole
                        ' term is added back, the total is scaled by xs and converted to square
                        ' metres, and the side area is added unscaled. For example, area
                        ' 12,000,000 with a hole of 500,000 and poles of 200,000, at xs 1 with no
                        ' side area, gives 11.3.
                        calcResult.result = (area - yzzModuleArea - _
                                             yzlModuleArea - _
                                             yzqModuleArea - _
                                             yzneqModuleArea - _
                                             yzbModuleArea - holeAreaMianJi - _
                                             boardHoleIntersectModuleArea1 - _
                                             boardHoleIntersectModuleArea2 - _
                                             boardHoleIntersectModuleArea8 - _
                                             boardOverArea - _
                                             boardHoleIntersectModuleArea7 - _
                                             boardHoleIntersectModuleArea3 - _
                                             boardHoleIntersectModuleArea6 - _
                                             boardHoleIntersectModuleArea4 - _
                                             boardHoleIntersectModuleArea5 + holeAreaByPly) * xs / 1000 / 1000 + _
                                             boardSideArea / 1000 / 1000
                    Else
                        ' This branch has the same formula layout minus the hole term, and the
                        ' pole term appears earlier in the text than in the hole branch.
                        If Math.Abs(xs - 1) < 0.00001 Then
                            calcResult.formula = "实体面积=" & tempAreastr & _
                                                 "-" & CTDbl(boardOverArea / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea1 / 1000 / 1000) & _
                                                 "-" & CTDbl(yzzModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(yzlModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(yzqModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(yzneqModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(yzbModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea2 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea8 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea7 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea3 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea4 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea5 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea6 / 1000 / 1000) & _
                                                 boardSideAreaStr & holeIntersectAreaCs
                        Else
                            calcResult.formula = "实体面积=" & tempAreastr & _
                                                 "-" & CTDbl(boardOverArea / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea1 / 1000 / 1000) & _
                                                 "-" & CTDbl(yzzModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(yzlModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(yzqModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(yzneqModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(yzbModuleArea / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea2 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea8 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea7 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea3 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea4 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea5 / 1000 / 1000) & _
                                                 "-" & CTDbl(boardHoleIntersectModuleArea6 / 1000 / 1000) & _
                                                 holeIntersectAreaCs & _
                                                 "*" & CTDbl(xs) & boardSideAreaCs
                        End If
                        ' The calculation matches the hole branch except that holeAreaMianJi is
                        ' not subtracted. The thickness add-back is still included, but it is 0
                        ' unless the separate-hole rule is on.
                        calcResult.result = (area - _
                                             yzzModuleArea - _
                                             yzlModuleArea - _
                                             yzqModuleArea - _
                                             yzneqModuleArea - _
                                             yzbModuleArea - _
                                             boardHoleIntersectModuleArea1 - _
                                             boardHoleIntersectModuleArea2 - _
                                             boardHoleIntersectModuleArea8 - _
                                             boardOverArea - _
                                             boardHoleIntersectModuleArea7 - _
                                             boardHoleIntersectModuleArea3 - _
                                             boardHoleIntersectModuleArea6 - _
                                             boardHoleIntersectModuleArea4 - _
                                             boardHoleIntersectModuleArea5 + holeAreaByPly) * xs / 1000 / 1000 + _
                                             boardSideArea / 1000 / 1000
                    End If
                End If
            Else
                ' In the face-based scheme, deductions are measured on the bottom faces, plus the
                ' side faces under the two-sided rule.
                Dim listAllBoardFace As New List(Of Face)
                listAllBoardFace.AddRange(listBottomFace) '添加下表面
                If hasSlabEdge = True Then
                    listAllBoardFace.AddRange(listSideFace) '添加侧面
                End If
                ' The main pass intersects against curSolid, while the hole-side pass below uses
                ' curEle. The += relies on BoardModuleInfo combining the two results.
                Dim allBoardModule1 As BoardModuleInfo = GetIntersectModule(curSolid, _
                                                                            listAllBoardFace, interElem, colInterModule, countItem)
                If isBoardSeparateHole = True Then
                    allBoardModule1 += GetIntersectModule(curEle, _
                                                     listHoleSideFace, interElem, colInterModule, countItem)
                End If
                ' The hole module is in square metres here and is compared with mbHoleCondition
                ' directly. Below the threshold, it is not deducted.
                If allBoardModule1.interHoleModule < mbHoleCondition Then
                    allBoardModule1.interHoleModule = 0
                End If
                ' A standard board converts area from square millimetres and applies xs. Otherwise
                ' bottomArea is already in square metres and is used without the coefficient.
                If isStander = True Then
                    If Math.Abs(xs - 1) < 0.00001 Then
                        calcResult.formula = "实体面积=" & tempAreastr
                    Else
                        calcResult.formula = "实体面积=" & tempAreastr & "*" & CTDbl(xs)
                    End If
                    calcResult.result = area * xs / 1000 / 1000
                Else
                    calcResult.formula = "板底面积=" & CTDbl(bottomArea)
                    calcResult.result = bottomArea
                End If
                ' The side and hole-side areas are parsed from text and added without xs.
                If hasSlabEdge = True Then
                    calcResult.formula &= "+侧面面积" & CTDbl(sideArea)
                    calcResult.result += CDbl(sideArea)
                End If
                If isBoardSeparateHole = True Then
                    calcResult.formula &= "+孔洞面积" & CTDbl(holeSideArea)
                    calcResult.result += CDbl(holeSideArea)
                End If
                ' The formula lists 25 categories. The subtraction below uses the same 25 in a
                ' different order, so adding a category means editing both.
                calcResult.formula &= "-" & CTDbl(allBoardModule1.interYZZModule) &
                                    "-" & CTDbl(allBoardModule1.interYZLModule) &
                                    "-" & CTDbl(allBoardModule1.interYZQModule) &
                                     "-" & CTDbl(allBoardModule1.interYZNEQModule) &
                                        "-" & CTDbl(allBoardModule1.interYZBModule) &
                                        "-" & CTDbl(allBoardModule1.interYZYTBModule) &
                                        "-" & CTDbl(allBoardModule1.interYZKTBModule) &
                                        "-" & CTDbl(allBoardModule1.interYZLTModule) &
                                        "-" & CTDbl(allBoardModule1.interZMModule) &
                                        "-" & CTDbl(allBoardModule1.interPoleModule) &
                                        "-" & CTDbl(allBoardModule1.interMTJModule) &
                                        "-" & CTDbl(allBoardModule1.interDLJCModule) &
                                        "-" & CTDbl(allBoardModule1.interZDModule) &
                                        "-" & CTDbl(allBoardModule1.interJCLModule) &
                                        "-" & CTDbl(allBoardModule1.interTXJCModule) &
                                        "-" & CTDbl(allBoardModule1.interSBJCModule) &
                                        "-" & CTDbl(allBoardModule1.interHJDModule) &
                                        "-" & CTDbl(allBoardModule1.interTWallModule) &
                                        "-" & CTDbl(allBoardModule1.interGirderModule) &
                                        "-" & CTDbl(allBoardModule1.interJSJModule) &
                                        "-" & CTDbl(allBoardModule1.interDGModule) &
                                        "-" & CTDbl(allBoardModule1.interLJYModule) &
                                        "-" & CTDbl(allBoardModule1.interSlabEdgeModule) &
                                        "-" & CTDbl(allBoardModule1.interBoardModule) &
                                        "-" & CTDbl(allBoardModule1.interHoleModule)
                ' The deductions are subtracted unscaled; only the standard base term carries xs.
                calcResult.result -= (allBoardModule1.interYZZModule +
                                      allBoardModule1.interYZLModule +
                                        allBoardModule1.interYZQModule +
                                        allBoardModule1.interYZNEQModule +
                                        allBoardModule1.interYZBModule +
                                        allBoardModule1.interYZYTBModule +
                                        allBoardModule1.interYZKTBModule +
                                        allBoardModule1.interYZLTModule +
                                        allBoardModule1.interZMModule +
                                          allBoardModule1.interPoleModule +
                                          allBoardModule1.interTXJCModule +
                                          allBoardModule1.interSBJCModule +
                                          allBoardModule1.interJCLModule +
                                          allBoardModule1.interZDModule +
                                          allBoardModule1.interMTJModule +
                                           allBoardModule1.interDLJCModule +
                                          allBoardModule1.interHJDModule +
                                            allBoardModule1.interTWallModule +
                                          allBoardModule1.interGirderModule +
                                          allBoardModule1.interJSJModule +
                                          allBoardModule1.interDGModule +
                                          allBoardModule1.interLJYModule +
                                          allBoardModule1.interSlabEdgeModule +
                                          allBoardModule1.interBoardModule +
                        allBoardModule1.interHoleModule)
            End If
            ' The slab-edge block adds its own bottom area, plus the side area under the two-sided
            ' rule, then subtracts the slab intersection modules. It appends a bracketed
            ' sub-formula to whichever main formula was built.
            If hasGirder = True Then
                Dim slabbottomareaStr As String = "板底面积=" & CTDbl(slabBottomArea)
                Dim listAllFace As New List(Of Face)
                listAllFace.AddRange(listSlabBottomFace) '添加下表面
                If hasSlabEdge = True Then
                    listAllFace.AddRange(listSlabSideFace) '添加侧面
                End If
                ' The slab faces are intersected through GetSlabIntersectModule against slabSolid.
                ' The same interElem and colInterModule are used, so its modules also appear in
                ' the final check content.
                Dim slabAreaIntersectModule As BoardModuleInfo = GetSlabIntersectModule(curEle,
                            slabSolid, listAllFace, interElem, colInterModule, countItem)
                ' slabBottomArea and slabSideArea are parsed with CDbl, so they must hold numeric
                ' text, and they are added in square metres.
                calcResult.result += CDbl(slabBottomArea)
                If hasSlabEdge = True Then
                    slabbottomareaStr &= "+" & CTDbl(slabSideArea)
                    calcResult.result += CDbl(slabSideArea)
                End If
                '板下表面开洞减去 暂不支持
                slabbottomareaStr &= _
                             "-" & CTDbl(slabAreaIntersectModule.interYZZModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interYZLModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interYZQModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interYZNEQModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interYZBModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interYZYTBModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interYZKTBModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interYZLTModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interZMModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interPoleModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interMTJModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interDLJCModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interZDModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interJCLModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interTXJCModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interSBJCModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interHJDModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interTWallModule) & _
                            "-" & CTDbl(slabAreaIntersectModule.interGirderModule) & _
                        "-" & CTDbl(slabAreaIntersectModule.interJSJModule) & _
                        "-" & CTDbl(slabAreaIntersectModule.interDGModule) & _
                             "-" & CTDbl(slabAreaIntersectModule.interLJYModule) & _
                            "-" & CTDbl(slabAreaIntersectModule.interBoardModule) & _
                        "-" & CTDbl(slabAreaIntersectModule.interSlabEdgeModule)
                ' The subtraction covers the same 24 categories listed in the sub-formula, in a
                ' different order. There is no hole category here.
                calcResult.result -= (slabAreaIntersectModule.interYZZModule + _
                                      slabAreaIntersectModule.interYZLModule + _
                                      slabAreaIntersectModule.interYZQModule + _
                                      slabAreaIntersectModule.interYZNEQModule + _
                                      slabAreaIntersectModule.interYZBModule + _
                                      slabAreaIntersectModule.interYZYTBModule + _
                                      slabAreaIntersectModule.interYZKTBModule + _
                                      slabAreaIntersectModule.interYZLTModule + _
                                      slabAreaIntersectModule.interZMModule + _
                                      slabAreaIntersectModule.interPoleModule + _
                                      slabAreaIntersectModule.interMTJModule + _
                                      slabAreaIntersectModule.interZDModule + _
                                      slabAreaIntersectModule.interJCLModule + _
                                      slabAreaIntersectModule.interSBJCModule + _
                                      slabAreaIntersectModule.interTXJCModule + _
                                      slabAreaIntersectModule.interDLJCModule + _
                                      slabAreaIntersectModule.interHJDModule + _
                                        slabAreaIntersectModule.interTWallModule + _
                                      slabAreaIntersectModule.interGirderModule + _
                                      slabAreaIntersectModule.interJSJModule + _
                                      slabAreaIntersectModule.interDGModule + _
                                      slabAreaIntersectModule.interLJYModule + _
                                      slabAreaIntersectModule.interBoardModule + _
                        slabAreaIntersectModule.interSlabEdgeModule)
                calcResult.formula &= "+板边圈梁扣减("
                calcResult.formula &= slabbottomareaStr
                calcResult.formula &= ")"
            End If
            ' Check content is built from the bottom faces and the shared module list. The
            ' side-face check uses the two-sided and separate-hole flags to decide which face
            ' lists apply.
            GetDedectionsCheckContent(listBottomFace, colInterModule, MemoryProperDataClass.CurType, countItem, calcResult)
            GetSideFaceCheckContent(hasSlabEdge, isBoardSeparateHole, listSideFace, listHoleSideFace, calcResult)
        End If
    End Sub
End Class
