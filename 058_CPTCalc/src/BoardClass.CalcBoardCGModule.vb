' Computes one board element's quantity (calcResult.result) and a readable formula, remark and
' characteristic, with a rule list that switches each deduction on. The rules first fill a
' BoardInterElem with collections taken from class-level fields such as colZD or colFloor. A
' standard path then subtracts per-category amounts, kept in mm², from area and scales by xs. A
' face-based path instead subtracts m² amounts returned by GetIntersectModule. A slab block and an
' addfloor multiplier may adjust the result afterwards. Every helper appends to one shared
' resultList, which GetDedectionsCheckContent reads last; the class field Ply may also change
' along the way.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CPTCalc.CommandCreateFM
Imports System.Math
Imports CadLib.CADCommand
Imports CadLib.CADProduct.Fiter
Imports CadLib.MathClass

Imports CADCreater
Imports ElevationLib
Imports CptLib
Imports CptLib.CptData
Imports System.Data.SqlServerCe


Partial Public Class BoardClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Two unit systems meet here. area and the amounts in the standard path are in mm², so
    ''' thresholds are compared after multiplying mbPoleCondition or mbHoleCondition by 1000*1000.
    ''' buttonArea, sideArea, holeSideArea and the slab areas are added straight to a result already
    ''' in m². calcResult is ByRef; in each path its formula and result are assigned, not appended,
    ''' before being extended, so earlier values there are replaced, while remark is appended to.
    ''' </summary>
    Private Sub CalcBoardCGModule(ByVal curSolid As Autodesk.Revit.DB.Solid, ByVal holeSolid As Autodesk.Revit.DB.Solid, ByVal elem As Autodesk.Revit.DB.Element _
            , ByVal slabSolid As Autodesk.Revit.DB.Solid, ByVal xs As Double, ByVal len As Double, ByVal area As Double, ByVal areaStr As String, ByVal listBottomFace As List(Of Face), ByVal buttonArea As Double, ByVal listSideFace As List(Of Face) _
            , ByVal sideArea As Double, ByVal listHoleSideFace As List(Of Face), ByVal holeSideArea As Double, ByVal slabBottomArea As Double, ByVal listSlabBottomFace As List(Of Face), ByVal slabSideArea As Double _
            , ByVal listSlabSideFace As List(Of Face), ByVal IsMultiDraw As Boolean, ByVal isStander As Boolean, ByVal isUltra As Boolean _
            , ByVal mbPoleCondition As Double, ByVal mbHoleCondition As Double, ByVal CGdownCondition As Double, ByVal CGupCondition As Double _
            , ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByVal CGAddFloormode As String, ByVal CGSplitmode As String, ByVal countItem As String, ByVal colEndCrossGirder As Collection _
            , ByVal colJSJParam As Collection, ByVal colJSJHoleParam As Collection, ByVal colDGParam As Collection, ByRef calcResult As CalcResult, ByVal characteristic As String)


        ' Shared accumulator handed to every deduction helper below and finally to
        ' GetDedectionsCheckContent, so the check content sees the records produced by whichever
        ' path ran.
        Dim resultList As New Collection

        '求面积模式
        If isBoardAmountByHeight Then calcResult.remark &= "(按层高:" & CTDbl(zcHeight) & "mm计)"

        ' Holds the intersecting-element collections chosen by the rules. It is the one object
        ' passed to GetBoardSideArea, GetIntersectModule and GetSlabIntersectModule, so a
        ' collection left unset here is simply not supplied to them.
        Dim boardInterElem As New BoardInterElem

        ' Set when any filtered collection (ZD, MTJ, JCL, TXJC, SBJC, DLJC, ZM) or the ramp, stand
        ' or stair collection is non-empty; True forces the face-based branch even in standard
        ' mode.
        Dim calcBottomFace As Boolean = False

        '相关的过滤集合
        Dim KPoleCollection As Collection = Nothing
        ' These stay Nothing unless their rule appears, and are later merged in pairs by
        ' AddTwoCollection into colInterPole and colInterGirder, so an unselected category is
        ' passed to the merge as Nothing.
        Dim QPoleCollection As Collection = Nothing
        Dim LGirderCollection As Collection = Nothing
        Dim CGirderCollection As Collection = Nothing
        Dim KGirderCollection As Collection = Nothing
        Dim DGirderCollection As Collection = Nothing

        ' isJScount turns on hole measurement in the standard path; without it holeModule is
        ' forced to 0 before the formulas are built.
        Dim isJScount As Boolean = False
        ' Starts as the hole parameter collection and is swapped for colJSJParam only when the
        ' 扣除集水井 rule is present, so CalcGirderAndTWallArea always receives one of the two.
        Dim colInterJSJParam As Collection = colJSJHoleParam
        Dim colInterDGParam As Collection = Nothing

        ' JSJPri keeps the 集水井 amount as a term of its own; when False that amount is folded into
        ' holeModule. girderPri enables the separate slab block near the end.
        Dim JSJPri As Boolean = False
        Dim girderPri As Boolean = False
        '孔洞是否自动找穿墙套管
        Dim autoFindChuanQiang As Boolean = False
        ' autoFindLouLou adds side faces to the face lists and adds the side area;
        ' autoFindChuanQiang, just above, adds the hole side faces and their area.
        Dim autoFindLouLou As Boolean = False
        '是否扣除梁
        Dim deductGirder As Boolean = False

        '读取过滤构件规则
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            ' The two sleeve rules only pick which class collections feed the pole merge; no
            ' intersection filtering is applied to them here.
            If arrRule.Contains("穿墙套管") Then KPoleCollection = colKPole
            If arrRule.Contains("穿楼板套管") Then QPoleCollection = colQPole

            '过滤蹲便
            If arrRule.Contains("扣除蹲便") Then
                ' FilterIntersectElement narrows colZD against curEle (flag True). The same
                ' pattern repeats for the following categories, and each non-empty result sets
                ' calcBottomFace.
                boardInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not boardInterElem.colInterZD Is Nothing AndAlso boardInterElem.colInterZD.Count > 0 Then
                    calcBottomFace = True
                End If
            End If

            If arrRule.Contains("扣除门套线") Then
                boardInterElem.colInterMTJ = FilterIntersectElement(curEle, colMTJ, True)
                If Not boardInterElem.colInterMTJ Is Nothing AndAlso boardInterElem.colInterMTJ.Count > 0 Then
                    calcBottomFace = True
                End If
            End If
            '过滤集成吊顶
            If arrRule.Contains("扣除集成吊顶") Then
                boardInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not boardInterElem.colInterJCL Is Nothing AndAlso boardInterElem.colInterJCL.Count > 0 Then
                    calcBottomFace = True
                End If
            End If


            ' Either variant of the opening rule selects colTXJC; the same two rule strings are
            ' tested again below to select colDLJC, so both collections are filled together.
            If arrRule.Contains("扣除同一圈洞口一部分") OrElse arrRule.Contains("扣除同一圈洞口") Then
                boardInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not boardInterElem.colInterTXJC Is Nothing AndAlso boardInterElem.colInterTXJC.Count > 0 Then
                    calcBottomFace = True
                End If
            End If

            '过滤顺扒卷材
            If arrRule.Contains("扣除顺坡卷材") Then
                boardInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not boardInterElem.colInterSBJC Is Nothing AndAlso boardInterElem.colInterSBJC.Count > 0 Then
                    calcBottomFace = True
                End If
            End If

            If arrRule.Contains("扣除同一圈洞口一部分") OrElse arrRule.Contains("扣除同一圈洞口") Then
                boardInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not boardInterElem.colInterDLJC Is Nothing AndAlso boardInterElem.colInterDLJC.Count > 0 Then
                    calcBottomFace = True
                End If
            End If

            '制模
            If arrRule.Contains("扣除制模") Then
                boardInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not boardInterElem.colInterZM Is Nothing AndAlso boardInterElem.colInterZM.Count > 0 Then
                    calcBottomFace = True
                End If
            End If

            '如果包含 压型钢板
            If arrRule.Contains("压型钢板") Then
                ' From here on, collections are assigned whole, without FilterIntersectElement,
                ' and none of these assignments changes calcBottomFace until the ramp rules
                ' further down.
                boardInterElem.colInterHJD = colHJD
            End If
            If arrRule.Contains("扣除实心楼板和砖石") Then
                boardInterElem.colInterBoard = colFloor
                boardInterElem.colInterBoard1 = colCrossBoard1
                boardInterElem.colInterBoard2 = colCrossBoard2
            End If
            ' Storing holeSolid and setting isJScount is what makes GetBoardHoleArea run later in
            ' the standard path.
            If arrRule.Contains("扣除洞口") Then
                isJScount = True
                boardInterElem.holeSolid = holeSolid
            End If
            If arrRule.Contains("扣除砌块墙砖胎模") Then
                boardInterElem.colInterTWall = colTwall
            End If

            ' Each of the four girder rules also sets deductGirder; without at least one of them,
            ' girderModule is zeroed after CalcGirderAndTWallArea.
            If arrRule.Contains("扣除横向梁") Then
                LGirderCollection = colLGirder
                deductGirder = True
            End If
            If arrRule.Contains("扣除纵向梁") Then
                CGirderCollection = colCGirder
                deductGirder = True
            End If
            If arrRule.Contains("扣除砼圈梁") Then
                KGirderCollection = colKGirder
                deductGirder = True
            End If
            ' The same 扣除独立柱 rule is read again below to select the DG parameter and element
            ' collections.
            If arrRule.Contains("扣除独立柱") Then
                DGirderCollection = colDGirder
                deductGirder = True
            End If
            If arrRule.Contains("孔洞自动捕捉穿墙套管") Then
                autoFindChuanQiang = True
            End If
            If arrRule.Contains("孔洞自动捕捉楼层过渡板") Then
                autoFindLouLou = True
            End If

            If arrRule.Contains("扣除连接域") Then
                boardInterElem.colInterLJY = colLJY
            End If

            ' Besides keeping the 集水井 term separate, this replaces the hole parameters handed to
            ' CalcGirderAndTWallArea with colJSJParam.
            If arrRule.Contains("扣除集水井") Then
                JSJPri = True
                colInterJSJParam = colJSJParam
                boardInterElem.colInterJsj = colJSJ
            End If

            If arrRule.Contains("扣除独立柱") Then
                colInterDGParam = colDGParam
                boardInterElem.colInterDG = colDG
            End If

            ' girderPri opens the slab block near the end, and GetSlabIntersectModule receives
            ' these three slab-edge collections through boardInterElem.
            If arrRule.Contains("扣除人防门框") Then
                girderPri = True
                boardInterElem.colInterSlabEdge = colSlabEdge1
                boardInterElem.colInterSlabEdge2 = colSlabEdge2
                boardInterElem.colInterSlabEdge3 = colSlabEdge3
            End If
            '主体柱点
            AddTwoCollection(KPoleCollection, QPoleCollection, boardInterElem.colInterPole)
            '主体梁
            AddTwoCollection(LGirderCollection, CGirderCollection, boardInterElem.colInterGirder)
            '主体梁
            AddTwoCollection(KGirderCollection, DGirderCollection, boardInterElem.colInterGirder)

            ' The rules from here on come after the merges, and their collections take no part in
            ' AddTwoCollection.
            If arrRule.Contains("扣除圆柱") Then
                boardInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("扣除砌块墙") Then
                boardInterElem.colInterYZL = colYZL
            End If
            If arrRule.Contains("扣除砌块墙顶部斜砖") Then
                ' The top and non-top brick rules both copy into the same colInterYZQ, so with
                ' both rules present it holds both sets, while the helpers still return separate
                ' interYZQModule and interYZNEQModule values.
                CopyCollection(colYZQ, boardInterElem.colInterYZQ)
            End If
            If arrRule.Contains("扣除砌块墙非顶部斜砖") Then
                CopyCollection(colYZNEQ, boardInterElem.colInterYZQ)
            End If
            If arrRule.Contains("扣除构造柱") Then
                boardInterElem.colInterYZB = colYZB
            End If
            ' Ramps, stands and stairs are assigned unfiltered, but they still set calcBottomFace
            ' when the class collection is non-empty.
            If arrRule.Contains("扣除坡道板") Then
                boardInterElem.colInterYZYTB = colYZYTB
                If Not boardInterElem.colInterYZYTB Is Nothing AndAlso boardInterElem.colInterYZYTB.Count > 0 Then
                    calcBottomFace = True
                End If
            End If
            If arrRule.Contains("扣除看台板") Then
                boardInterElem.colInterYZKTB = colYZKTB
                If Not boardInterElem.colInterYZKTB Is Nothing AndAlso boardInterElem.colInterYZKTB.Count > 0 Then
                    calcBottomFace = True
                End If
            End If
            If arrRule.Contains("扣除楼梯") Then
                boardInterElem.colInterYZLT = colYZLT
                If Not boardInterElem.colInterYZLT Is Nothing AndAlso boardInterElem.colInterYZLT.Count > 0 Then
                    calcBottomFace = True
                End If
            End If
        End If

        '计算多级高度减层
        GetJLCGZJCCondition(JLCGConditions, JLZJCConditions, zcHeight, CGdownCondition, ZJCCondition)

        ' addfloor is passed to GetAddfloor, which fills it and returns remark text. It stays 0
        ' when ZJCCondition is not positive, and it multiplies the result only in the 整体 split
        ' mode.
        Dim addfloor As Integer = 0
        If ZJCCondition > 0 Then
            ' The height is capped at CGupCondition before CInt: zcHeight 5200 with CGupCondition
            ' 4500 passes 4500, while zcHeight 3000 passes 3000.
            calcResult.remark &= GetAddfloor(CInt(If(zcHeight > CGupCondition, CGupCondition, zcHeight)), CInt(CGdownCondition), ZJCCondition, CGAddFloormode, addfloor) & "；"

            calcResult.characteristic = characteristic & "切板层数 = " & addfloor & "；"
        End If


        ' The standard path needs isStander, no bottom-face deduction, and xs within 0.0001 of 1:
        ' 1.00005 qualifies and 1.01 does not. Anything else goes to the face-based path below.
        If isStander AndAlso Not calcBottomFace AndAlso Abs(xs - 1) < 0.0001 Then  '标准模式

            Dim resultHoleFace As Collection = Nothing
            '侧面加模型的公式
            Dim sideFormula As String = ""
            '侧面加的模型
            Dim Zongjiaomo As Double = 0
            '侧面加模型的字符
            Dim Zongjiaostr As String = ""
            '坡板的坡脚部分
            Dim ZongjiaPobaotr As String = ""

            ' GetBoardSideArea returns the side amount Zongjiaomo and fills Zongjiaostr and
            ' ZongjiaPobaotr; the amount is added to the result after dividing by 1000*1000.
            If autoFindLouLou Then

                Zongjiaomo = GetBoardSideArea(curEle, boardInterElem.colInterYZL, boardInterElem.colInterGirder, xs, boardInterElem.colInterBoard, boardInterElem.colInterPole, boardInterElem.colInterTWall, boardInterElem.colInterHJD, boardInterElem.colInterSlabEdge, Zongjiaostr, ZongjiaPobaotr, resultList, boardInterElem.colInterYZQ, boardInterElem.colInterYZB, boardInterElem.colInterYZZ)


                ' The side term enters the formula only when Zongjiaomo exceeds 1. len and
                ' boardPly are divided by 1000 before formatting, so 6000 becomes 6.
                If Zongjiaomo > 1 Then sideFormula = "+" & CTDbl((len / 1000)) & "m*" & CTDbl((boardPly / 1000)) & "*" & Zongjiaostr & ")"
            End If

            ' Per-category deduction totals, all in mm² in this path; they are divided by
            ' 1000*1000 only when printed or when the result is formed.
            Dim interYZZModule As Double = 0.0
            Dim interYZLModule As Double = 0.0
            Dim interPoleModule As Double = 0.0
            Dim interHJDModule As Double = 0.0
            Dim interTWallModule As Double = 0.0
            Dim girderModule As Double = 0.0
            Dim interYZQModule As Double = 0
            Dim interYZNEQModule As Double = 0
            Dim interYZBModule As Double = 0
            Dim interJSJModule As Double = 0
            Dim interDGModule As Double = 0
            Dim interLJYModule As Double = 0
            Dim interSlabEdgeModule As Double = 0
            Dim holeFormula As String = ""
            Dim holeArea As Double = 0
            Dim holeModule As Double = 0
            Dim holeModuleResult As Double = 0

            '获取孔洞的面积
            If isJScount Then

                holeFormula = ""
                holeArea = 0
                ' GetBoardHoleArea returns the total hole amount in mm² and also fills
                ' resultHoleFace, holeFormula and holeArea. holeModuleResult is holeArea times
                ' Ply, the amount later added back to the result.
                holeModule = GetBoardHoleArea(m_doc, m_app, curEle, mbHoleCondition, CurGraphy, resultHoleFace, holeFormula, holeArea)
                holeModuleResult = CDbl(CTDbl(holeArea * Ply))
            End If

            ' Filled by CalcGirderAndTWallArea and then merged with resultHoleFace for the board
            ' overlap step.
            Dim girderCollection As Collection = Nothing

            ' Fills each per-category total and girderCollection in one call; mbPoleCondition is
            ' converted to mm² here, so 0.2 becomes 200000.
            CalcGirderAndTWallArea(boardInterElem.colInterYZL, boardInterElem.colInterPole, boardInterElem.colInterHJD _
                      , boardInterElem.colInterGirder, boardInterElem.colInterTWall, boardInterElem.colInterLJY, boardInterElem.colInterSlabEdge _
                      , colInterJSJParam, colInterDGParam, deductGirder, resultHoleFace, xs, colEndCrossGirder _
                      , mbPoleCondition * 1000 * 1000, interYZLModule, interPoleModule, interHJDModule, girderModule, interTWallModule, interLJYModule _
                      , interSlabEdgeModule, interJSJModule, interDGModule, girderCollection, resultList, interYZQModule, boardInterElem.colInterYZQ, interYZBModule, boardInterElem.colInterYZB _
                      , interYZNEQModule, interYZZModule, boardInterElem.colInterYZZ)

            ' girderModule is discarded unless a girder rule was given and the merged girder
            ' collection has members.
            If Not deductGirder OrElse boardInterElem.colInterGirder.Count = 0 Then girderModule = 0

            Dim allCollection As Collection = Nothing
            ' allCollection combines hole faces and girders so that GetBoardOverAreaByEntity
            ' receives both.
            AddTwoCollection(resultHoleFace, girderCollection, allCollection)


            ' Hole side faces are scanned only when capture is enabled and the holes pass the
            ' threshold; with mbHoleCondition 0.3, holeModule must exceed 300000.
            If autoFindChuanQiang And holeModule > mbHoleCondition * 1000 * 1000 Then


                Dim resultModule = GetIntersectModule(curEle, listHoleSideFace, boardInterElem, resultList, countItem)


                ' GetIntersectModule returns m², so each value is scaled by 1000*1000 before
                ' joining the mm² totals; 0.12 becomes 120000.
                interYZZModule += resultModule.interYZZModule * 1000 * 1000
                interYZLModule += resultModule.interYZLModule * 1000 * 1000
                interYZQModule += resultModule.interYZQModule * 1000 * 1000
                interYZNEQModule += resultModule.interYZNEQModule * 1000 * 1000
                interYZBModule += resultModule.interYZBModule * 1000 * 1000

                interPoleModule += resultModule.interPoleModule * 1000 * 1000
                interHJDModule += resultModule.interHJDModule * 1000 * 1000
                interJSJModule += resultModule.interJSJModule * 1000 * 1000
                interDGModule += resultModule.interDGModule * 1000 * 1000
                girderModule += resultModule.interGirderModule * 1000 * 1000

                interTWallModule += resultModule.interTWallModule * 1000 * 1000
                interLJYModule += resultModule.interLJYModule * 1000 * 1000
                interSlabEdgeModule += resultModule.interSlabEdgeModule * 1000 * 1000
            End If



            ' Without capture, the hole formula and the add-back holeModuleResult are dropped, so
            ' holes are only subtracted.
            If Not autoFindChuanQiang Then
                holeFormula = ""
                holeModuleResult = 0
            End If
            ' Without the 集水井 rule, that amount moves into holeModule: holeModule 500000 and
            ' interJSJModule 200000 become 700000 and 0. The larger holeModule is what the
            ' threshold test below sees.
            If Not JSJPri Then
                holeModule += interJSJModule
                interJSJModule = 0
            End If

            '不自动找孔洞模数时，孔洞的模数置空
            If Not isJScount Then
                ' This also discards any 集水井 amount moved in just above.
                holeModule = 0
            End If

            Dim extraArea As Double = 0.0

            ' Returns the overlap with colInterBoard in mm², subtracted in both formula branches
            ' below; isUltra and CGdownCondition are passed through.
            Dim interBoardModule As Double = GetBoardOverAreaByEntity(curEle, CurGraphy, boardInterElem.colInterBoard, allCollection, isUltra, CGdownCondition, extraArea, resultList)

            Dim integrateTopSide As Boolean = False
            ' Non-floor elements bypass the deduction formula: their whole area is set as formula
            ' and result, so the totals computed above do not reach the result.
            If Not TypeOf curEle Is Autodesk.Revit.DB.Floor Then
                integrateTopSide = True
                If TypeOf curEle Is FootPrintRoof OrElse TypeOf curEle Is ExtrusionRoof Then
                    ' Revit reports feet, so volume uses 0.3048 cubed and thickness 0.3048. Area
                    ' is volume over thickness, so 3 m³ over 0.15 m gives 20 m², and a zero
                    ' thickness gives 0. The class field Ply is overwritten here.
                    Dim volume = CDbl(curEle.get_Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED).AsDouble * 0.3048 * 0.3048 * 0.3048)
                    Ply = CDbl(curEle.get_Parameter(BuiltInParameter.ROOF_ATTR_THICKNESS_PARAM).AsDouble * 0.3048)
                    Dim roofArea = CDbl(If(Ply = 0, 0, volume / Ply))
                    calcResult.formula = "+构件的面积=" & CTDbl(roofArea)
                    calcResult.result = roofArea
                Else
                    ' Other non-floor elements use the full surface area of the solid from
                    ' CalcGeometry3D.ExtraSolid, converted from square feet with 0.3048 squared.
                    Dim LRArea = CalcGeometry3D.ExtraSolid(curEle).SurfaceArea * 0.3048 * 0.3048
                    calcResult.formula = "+构件的面积=" & CTDbl(LRArea)
                    calcResult.result = LRArea
                End If
            End If

            ' A multi-drawn floor also bypasses the deductions and uses its computed host area,
            ' converted to m².
            If TypeOf curEle Is Autodesk.Revit.DB.Floor AndAlso IsMultiDraw Then
                integrateTopSide = True
                Dim BottomArea = CDbl(curEle.get_Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble * 0.3048 * 0.3048)
                calcResult.formula = "+构件的面积=" & CTDbl(BottomArea)
                calcResult.result = BottomArea
            End If

            If Not integrateTopSide Then
                ' Holes count only above the threshold in mm². This branch shows the 扣孔洞 term and
                ' subtracts holeModule; the Else branch does neither.
                If (holeModule) > mbHoleCondition * 1000 * 1000 Then

                    ' With xs at 1 the formula omits the factor and includes sideFormula; the
                    ' other variant shows the factor and ZongjiaPobaotr instead.
                    If Abs(xs - 1) < 0.0001 Then
                        calcResult.formula = "+(构件面积" & areaStr & "-扣孔洞" & CTDbl(holeModule / 1000 / 1000) _
                                           & "-扣同一圈洞口" & CTDbl(interBoardModule / 1000 / 1000) _
                                           & "-扣圆柱模数" & CTDbl(interYZZModule / 1000 / 1000) _
                                           & "-扣砌块墙模数" & CTDbl(interYZLModule / 1000 / 1000) _
                                           & "-扣砌块墙顶部斜砖模数" & CTDbl(interYZQModule / 1000 / 1000) _
                                           & "-扣砌块墙非顶部斜砖模数" & CTDbl(interYZNEQModule / 1000 / 1000) _
                                           & "-扣构造柱模数" & CTDbl(interYZBModule / 1000 / 1000) _
                                           & "-扣过梁模数" & CTDbl(girderModule / 1000 / 1000) _
                                           & "-扣压型钢板" & CTDbl(interHJDModule / 1000 / 1000) _
                                           & "-扣独立洞口" & CTDbl(interPoleModule / 1000 / 1000) _
                                           & "-扣砌块墙砖胎模" & CTDbl(interTWallModule / 1000 / 1000) _
                                           & "-扣人防门框" & CTDbl(interJSJModule / 1000 / 1000) _
                                           & "-扣独立柱" & CTDbl(interDGModule / 1000 / 1000) _
                                           & "-扣连接域" & CTDbl(interLJYModule / 1000 / 1000) _
                                           & "-进入配筋的墙" & CTDbl(interSlabEdgeModule / 1000 / 1000) _
                                           & sideFormula _
                                           & holeFormula _
                                           & ")"
                    Else
                        calcResult.formula = "+(构件面积" & areaStr & "-扣孔洞" & CTDbl(holeModule / 1000 / 1000) _
                                           & "-扣同一圈洞口" & CTDbl(interBoardModule / 1000 / 1000) _
                                           & "-扣圆柱模数" & CTDbl(interYZZModule / 1000 / 1000) _
                                           & "-扣砌块墙模数" & CTDbl(interYZLModule / 1000 / 1000) _
                                           & "-扣砌块墙顶部斜砖模数" & CTDbl(interYZQModule / 1000 / 1000) _
                                           & "-扣砌块墙非顶部斜砖模数" & CTDbl(interYZNEQModule / 1000 / 1000) _
                                           & "-扣构造柱模数" & CTDbl(interYZBModule / 1000 / 1000) _
                                           & "-扣过梁模数" & CTDbl(girderModule / 1000 / 1000) _
                                           & "-扣压型钢板" & CTDbl(interHJDModule / 1000 / 1000) _
                                           & "-扣独立洞口" & CTDbl(interPoleModule / 1000 / 1000) _
                                           & "-扣砌块墙砖胎模" & CTDbl(interTWallModule / 1000 / 1000) _
                                           & "-扣人防门框" & CTDbl(interJSJModule / 1000 / 1000) _
                                           & "-扣独立柱" & CTDbl(interDGModule / 1000 / 1000) _
                                           & "-扣连接域" & CTDbl(interLJYModule / 1000 / 1000) _
                                           & "-进入配筋的墙" & CTDbl(interSlabEdgeModule / 1000 / 1000) _
                                           & holeFormula _
                                           & ")*系数=" & CTDbl(xs) & ZongjiaPobaotr
                    End If
                    ' Subtracts every mm² total, holes included, adds back holeModuleResult,
                    ' scales by xs, converts to m² and adds the side amount. For example, area
                    ' 20000000, deductions 2000000, xs 1 and Zongjiaomo 0 give 18.
                    calcResult.result = (area - interYZZModule - interYZLModule - interYZQModule - interYZNEQModule - interYZBModule - holeModule - interPoleModule - interHJDModule - interBoardModule - girderModule - interTWallModule - interJSJModule - interSlabEdgeModule - interDGModule - interLJYModule + holeModuleResult) * xs / 1000 / 1000 + Zongjiaomo / 1000 / 1000

                Else
                    ' Same factor split as above, with the tolerance on xs at 0.00001.
                    If Abs(xs - 1) < 0.00001 Then
                        calcResult.formula = "+(构件面积" & areaStr _
                                & "-扣同一圈洞口" & CTDbl((interBoardModule) / 1000 / 1000) _
                                & "-扣独立洞口" & CTDbl((interPoleModule) / 1000 / 1000) _
                                & "-扣圆柱模数" & CTDbl(interYZZModule / 1000 / 1000) _
                                           & "-扣砌块墙模数" & CTDbl(interYZLModule / 1000 / 1000) _
                                           & "-扣砌块墙顶部斜砖模数" & CTDbl(interYZQModule / 1000 / 1000) _
                                           & "-扣砌块墙非顶部斜砖模数" & CTDbl(interYZNEQModule / 1000 / 1000) _
                                           & "-扣构造柱模数" & CTDbl(interYZBModule / 1000 / 1000) _
                                           & "-扣过梁模数" & CTDbl(girderModule / 1000 / 1000) _
                                & "-扣压型钢板" & CTDbl(interHJDModule / 1000 / 1000) _
                                & "-扣砌块墙砖胎模" & CTDbl(interTWallModule / 1000 / 1000) _
                                & "-扣人防门框" & CTDbl(interJSJModule / 1000 / 1000) _
                                           & "-扣独立柱" & CTDbl(interDGModule / 1000 / 1000) _
                                & "-扣连接域" & CTDbl(interLJYModule / 1000 / 1000) _
                                & "-进入配筋的墙" & CTDbl(interSlabEdgeModule / 1000 / 1000) _
                                & sideFormula _
                                & holeFormula _
                                & ")"
                    Else
                        calcResult.formula = "+(构件面积" & areaStr _
                                  & "-扣同一圈洞口" & CTDbl((interBoardModule) / 1000 / 1000) _
                                  & "-扣独立洞口" & CTDbl((interPoleModule) / 1000 / 1000) _
                                  & "-扣圆柱模数" & CTDbl(interYZZModule / 1000 / 1000) _
                                           & "-扣砌块墙模数" & CTDbl(interYZLModule / 1000 / 1000) _
                                           & "-扣砌块墙顶部斜砖模数" & CTDbl(interYZQModule / 1000 / 1000) _
                                           & "-扣砌块墙非顶部斜砖模数" & CTDbl(interYZNEQModule / 1000 / 1000) _
                                           & "-扣构造柱模数" & CTDbl(interYZBModule / 1000 / 1000) _
                                           & "-扣过梁模数" & CTDbl(girderModule / 1000 / 1000) _
                                  & "-扣压型钢板" & CTDbl(interHJDModule / 1000 / 1000) _
                                  & "-扣砌块墙砖胎模" & CTDbl(interTWallModule / 1000 / 1000) _
                                  & "-扣人防门框" & CTDbl(interJSJModule / 1000 / 1000) _
                                  & "-扣独立柱" & CTDbl(interDGModule / 1000 / 1000) _
                                  & "-扣连接域" & CTDbl(interLJYModule / 1000 / 1000) _
                                & "-进入配筋的墙" & CTDbl(interSlabEdgeModule / 1000 / 1000) _
                                & holeFormula _
                                  & ")*系数=" & CTDbl(xs) & ZongjiaPobaotr

                    End If
                    ' Same sum as the hole branch but without holeModule: with mbHoleCondition 0.5
                    ' and holeModule 300000, the holes stay in the area. holeModuleResult is still
                    ' added back when capture is on.
                    calcResult.result = (area - interYZZModule - interYZLModule - interYZQModule - interYZNEQModule - interYZBModule - interPoleModule - interHJDModule - girderModule - interBoardModule - interTWallModule - interJSJModule - interSlabEdgeModule - interDGModule - interLJYModule + holeModuleResult) * xs / 1000 / 1000 + Zongjiaomo / 1000 / 1000


                End If
            End If
        Else


            ' Face-based path; the bottom faces are copied into a new list so that listBottomFace
            ' itself is not extended.
            Dim tempList As New List(Of Face)
            tempList.AddRange(listBottomFace)

            '侧面总加
            If autoFindLouLou Then
                tempList.AddRange(listSideFace)
            End If

            ' This call works on curSolid with the face list, while the hole side faces use
            ' curEle; the two results are combined through the result type's + operator.
            Dim resultModule = GetIntersectModule(curSolid, tempList, boardInterElem, resultList, countItem)
            If autoFindChuanQiang Then
                resultModule += GetIntersectModule(curEle, listHoleSideFace, boardInterElem, resultList, countItem)
            End If

            ' Here the hole amount and mbHoleCondition are compared directly, with no 1000*1000
            ' factor, and an amount below the threshold is not deducted.
            If resultModule.interHoleModule < mbHoleCondition Then
                resultModule.interHoleModule = 0
            End If

            ' Standard mode starts from area converted from mm² and scaled by xs; other modes
            ' start from buttonArea, which is added unscaled.
            If isStander Then
                If Abs(xs - 1) < 0.00001 Then

                    calcResult.formula = "+面积" & areaStr
                Else

                    calcResult.formula = "+(面积" & areaStr & "*系数" & CTDbl(xs)
                End If

                calcResult.result = area * xs / 1000 / 1000

            Else
                calcResult.formula = "+车位面积" & CTDbl(buttonArea)
                calcResult.result = buttonArea
            End If

            ' Side and hole side areas are added in m² before any subtraction.
            If autoFindLouLou Then
                calcResult.formula &= "+侧面中线积=" & CTDbl(sideArea)
                calcResult.result += sideArea
            End If
            If autoFindChuanQiang Then
                calcResult.formula &= "+穿墙孔洞侧面面积=" & CTDbl(holeSideArea)
                calcResult.result += holeSideArea
            End If

            ' Each term shown here is also subtracted below, so the formula and the result stay in
            ' step; change both together.
            calcResult.formula = calcResult.formula _
                                  & "-圆柱" & CTDbl(resultModule.interYZZModule) _
                                           & "-砌块墙" & CTDbl(resultModule.interYZLModule) _
                                           & "-砌块墙顶部斜砖" & CTDbl(resultModule.interYZQModule) _
                                           & "-砌块墙非顶部斜砖" & CTDbl(resultModule.interYZNEQModule) _
                                           & "-构造柱" & CTDbl(resultModule.interYZBModule) _
                                           & "-坡道板" & CTDbl(resultModule.interYZYTBModule) _
                                           & "-看台板" & CTDbl(resultModule.interYZKTBModule) _
                                           & "-楼梯" & CTDbl(resultModule.interYZLTModule) _
                                           & "-制模" & CTDbl(resultModule.interZMModule) _
                                           & "-洞口线" & CTDbl(resultModule.interPoleModule) _
                                           & "-门套" & CTDbl(resultModule.interMTJModule) _
                                           & "-冻融线" & CTDbl(resultModule.interDLJCModule) _
                                  & "-蹲便" & CTDbl(resultModule.interZDModule) _
                                  & "-集成吊顶" & CTDbl(resultModule.interJCLModule) _
                                  & "-同一圈洞口" & CTDbl(resultModule.interTXJCModule) _
                                  & "-顺扒卷材" & CTDbl(resultModule.interSBJCModule) _
                                  & "-压型钢板" & CTDbl(resultModule.interHJDModule) _
                                  & "-砌块墙砖胎模" & CTDbl(resultModule.interTWallModule) _
                                  & "-过梁" & CTDbl(resultModule.interGirderModule) _
                                  & "-人防门框" & CTDbl(resultModule.interJSJModule) _
                                  & "-独立柱" & CTDbl(resultModule.interDGModule) _
                                  & "-连接域" & CTDbl(resultModule.interLJYModule) _
                                  & "-进入配筋的墙" & CTDbl(resultModule.interSlabEdgeModule) _
                                  & "-实心楼板、砖石" & CTDbl(resultModule.interBoardModule) _
                                  & "-洞口" & CTDbl(resultModule.interHoleModule)

            ' Subtracts the same 25 amounts listed in the formula, all in m².
            calcResult.result -= (resultModule.interYZZModule _
                                  + resultModule.interYZLModule _
                                           + resultModule.interYZQModule _
                                           + resultModule.interYZNEQModule _
                                           + resultModule.interYZBModule _
                                           + resultModule.interYZYTBModule _
                                           + resultModule.interYZKTBModule _
                                           + resultModule.interYZLTModule _
                                           + resultModule.interZMModule _
                                           + resultModule.interPoleModule _
                                           + resultModule.interTXJCModule _
                                           + resultModule.interSBJCModule _
                                  + resultModule.interJCLModule _
                                  + resultModule.interZDModule _
                                  + resultModule.interMTJModule _
                                           + resultModule.interDLJCModule _
                                  + resultModule.interHJDModule _
                                  + resultModule.interTWallModule _
                                  + resultModule.interGirderModule _
                                  + resultModule.interJSJModule _
                                  + resultModule.interDGModule _
                                  + resultModule.interLJYModule _
                                  + resultModule.interSlabEdgeModule _
                                  + resultModule.interBoardModule _
                                  + resultModule.interHoleModule)
        End If

        ' Slab block: a second face-based measure on slabSolid, added on top of whatever the
        ' chosen path produced.
        If girderPri Then

            Dim tempList1 As New List(Of Face)
            tempList1.AddRange(listSlabBottomFace)

            '侧面总加
            If autoFindLouLou Then
                tempList1.AddRange(listSlabSideFace)
            End If

            ' GetSlabIntersectModule takes both curEle and slabSolid; its values are in m², like
            ' the other face-based results.
            Dim resultModule = GetSlabIntersectModule(curEle, slabSolid, tempList1, boardInterElem, resultList, countItem)

            ' Slab bottom area, and slab side area when side capture is on, are added in m² before
            ' the slab deductions.
            Dim resultStr = "+板底面积" & CTDbl(slabBottomArea)
            calcResult.result += slabBottomArea
            If autoFindLouLou Then

                resultStr &= "+板侧面积" & CTDbl(slabSideArea)
                calcResult.result += slabSideArea
            End If
            resultStr &= "-圆柱" & CTDbl(resultModule.interYZZModule) _
                                           & "-砌块墙" & CTDbl(resultModule.interYZLModule) _
                                           & "-砌块墙顶部斜砖" & CTDbl(resultModule.interYZQModule) _
                                           & "-砌块墙非顶部斜砖" & CTDbl(resultModule.interYZNEQModule) _
                                           & "-构造柱" & CTDbl(resultModule.interYZBModule) _
                                           & "-坡道板" & CTDbl(resultModule.interYZYTBModule) _
                                           & "-看台板" & CTDbl(resultModule.interYZKTBModule) _
                                           & "-楼梯" & CTDbl(resultModule.interYZLTModule) _
                                           & "-制模" & CTDbl(resultModule.interZMModule) _
                                           & "-洞口" & CTDbl(resultModule.interPoleModule) _
                                           & "-门套" & CTDbl(resultModule.interMTJModule) _
                                           & "-冻融线" & CTDbl(resultModule.interDLJCModule) _
                                           & "-蹲便" & CTDbl(resultModule.interZDModule) _
                                           & "-集成吊顶" & CTDbl(resultModule.interJCLModule) _
                                           & "-同一圈洞口" & CTDbl(resultModule.interTXJCModule) _
                                           & "-顺扒卷材" & CTDbl(resultModule.interSBJCModule) _
                                           & "-压型钢板" & CTDbl(resultModule.interHJDModule) _
                                           & "-砌块墙砖胎模" & CTDbl(resultModule.interTWallModule) _
                                           & "-过梁" & CTDbl(resultModule.interGirderModule) _
                                           & "-人防门框" & CTDbl(resultModule.interJSJModule) _
                                           & "-独立柱" & CTDbl(resultModule.interDGModule) _
                                           & "-连接域" & CTDbl(resultModule.interLJYModule) _
                                           & "-实心楼板、砖石" & CTDbl(resultModule.interBoardModule) _
                                           & "-进入配筋的墙" & CTDbl(resultModule.interSlabEdgeModule)

            ' Subtracts the same terms listed in resultStr; this block has no hole term.
            calcResult.result -= (resultModule.interYZZModule _
                                  + resultModule.interYZLModule _
                                           + resultModule.interYZQModule _
                                           + resultModule.interYZNEQModule _
                                           + resultModule.interYZBModule _
                                           + resultModule.interYZYTBModule _
                                           + resultModule.interYZKTBModule _
                                           + resultModule.interYZLTModule _
                                           + resultModule.interZMModule _
                                           + resultModule.interPoleModule _
                                           + resultModule.interMTJModule _
                                           + resultModule.interZDModule _
                                           + resultModule.interJCLModule _
                                  + resultModule.interSBJCModule _
                                           + resultModule.interTXJCModule _
                                           + resultModule.interDLJCModule _
                                           + resultModule.interHJDModule _
                                           + resultModule.interTWallModule _
                                           + resultModule.interGirderModule _
                                           + resultModule.interJSJModule _
                                           + resultModule.interDGModule _
                                           + resultModule.interLJYModule _
                                           + resultModule.interBoardModule _
                                           + resultModule.interSlabEdgeModule)
            ' The slab part is appended in its own parentheses to the existing formula.
            calcResult.formula &= "+(" & resultStr & ")"
        End If

        ' Only 整体 mode multiplies by the layer count: with addfloor 3 a result of 12 becomes 36,
        ' and an addfloor of 0 gives 0.
        If CGSplitmode = "整体" AndAlso ZJCCondition > 0 Then
            ' An opening parenthesis is prefixed so that the whole formula is grouped before the
            ' multiplier.
            calcResult.formula = "(" & calcResult.formula & "*切板层数=" & CStr(addfloor)
            calcResult.result *= addfloor
        End If
        '冒烟测试不同的颜色 
        Dim checkFaceCol As New List(Of Face)
        ' The check content uses the element bottom faces, plus the side faces when side capture
        ' is on, together with every record collected in resultList.
        checkFaceCol.AddRange(listBottomFace)
        If autoFindLouLou Then
            checkFaceCol.AddRange(listSideFace)
        End If
        ' Called last, so that resultList and calcResult already carry every deduction and the
        ' final value.
        GetDedectionsCheckContent(checkFaceCol, resultList, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub


End Class
