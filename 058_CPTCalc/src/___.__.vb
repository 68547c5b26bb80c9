' Computes one volume quantity for a wall and writes a numeric result and a readable formula into
' a CalcResult, but only when zcHeight exceeds QTCGCondition. The method first uses the rule list
' arrRule to decide which kinds of neighbouring elements are deducted, and collects them in a
' WallInterElem. It then takes one of three routes. Rectangular walls with none of the pier-like
' blocks are priced with a length × height × thickness formula. Rectangular walls that have such
' blocks use the same gross formula minus solid intersection volumes. Other walls use the volume
' of their solid minus those intersections. Class-level members such as curEle, isRectWall, the
' element collections, zcDownHeight and CGCondition are only read here, so they must be filled
' before the call.
Imports CadLib.CommandClass
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.UI.Selection
Imports CPTCalc.PubModule
Imports CptLib
Imports RevitLib
Imports Func
Imports CPTCalc.CutRelations
Imports GraphicsMathLib.MathHelper
Imports GraphicsMathLib.MathAidFunc
Imports CadLib
Imports CadLib.DrawClass
Imports CadLib.DrawAidFunc
Imports Graphics2DLib.Graphics2DLib
Imports ElevationLib.MemoryProperDataClass
Imports Autodesk.Revit.ApplicationServices
Imports ProjectXmlAndImge
Imports CPTCalc.VolumeCostCal

Partial Class WallClass
    Inherits BaoWenDecorateBase

#Region "墙装饰算量"


    ''' <summary>
    ''' Lengths such as wallLen, tempHeight, ZPly and VolCGCondition are in millimetres; the final
    ''' result is divided down to cubic metres. calcResult is passed ByRef and receives the formula,
    ''' the result, and possibly the remark and characteristic. colQWall1, the girder, floor and CT
    ''' collections are used only when the matching rule keys are present in arrRule.
    ''' </summary>
    Private Sub CalcQWallCGVol(ByVal curSolid As Solid,
                        ByVal wallLen As Double,
                        ByVal tempHeight As Double,
                        ByVal ZPly As Double,
                        ByVal zcHeight As Double,
                        ByVal arrRule As ArrayList,
                        ByVal colQWall1 As Collection,
                        ByVal colGirder1 As Collection,
                        ByVal colGirder2 As Collection,
                        ByVal colFloor1 As Collection,
                        ByVal colFloor2 As Collection,
                        ByVal colCT1 As Collection,
                        ByVal colCT2 As Collection,
                        ByVal volHoleCondition As Double,
                        ByVal isVolUltra As Boolean,
                        ByVal VolCGCondition As Double, ByVal CGVolMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal cgSplitMethod As CalcMethod,
                        isQdOrDe As Boolean,
                        ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' When the volume method equals this key's text, the whole body is skipped: calcResult is
        ' left untouched and GetDedectionsCheckContent is not called.
        If Not CGVolMethod.mode = MessageModule.CalcSecondSolid(11608) Then
            Dim interElem As New WallInterElem
            Dim colFormulaVol As New Collection
            ' Set when any of the pier-like collections below (ZD, MTJ, DLJC, JSJ, JCL, TXJC,
            ' SBJC, YZYTB, YZKTB, YZLT) is non-empty; a True value sends a rectangular wall to the
            ' solid-intersection route at 229 instead of the analytic one.
            Dim isHaveInterZD As Boolean = False

            ' Each of these stays Nothing unless a matching rule key is found in arrRule, so a
            ' disabled rule contributes nothing to the deductions computed later.
            Dim colKPole1 As Collection = Nothing
            Dim colQPole1 As Collection = Nothing
            Dim colKPole2 As Collection = Nothing
            Dim colGPole1 As Collection = Nothing
            Dim colYZ1 As Collection = Nothing
            Dim colGL1 As Collection = Nothing
            Dim colGL2 As Collection = Nothing
            Dim interY As Double = 0.0
            Dim interFormulaY As String = ""
            Dim colBoard1 As Collection = Nothing
            Dim colBoard2 As Collection = Nothing
            Dim isVar3 As Boolean = False
            Dim colQLQZ1 As Collection = Nothing
            Dim colFLFZ1 As Collection = Nothing
            Dim colGLFZ1 As Collection = Nothing
            Dim colCTFZ1 As Collection = Nothing
            Dim colCTFZ2 As Collection = Nothing
            Dim colQLFL As Collection = Nothing
            Dim colFZFZ1 As Collection = Nothing
            Dim interVarStairLanding As Double = 0
            Dim colMCD1 As Collection = Nothing
            Dim otherVarArr As Collection = Nothing
            ' id starts at 0; GetAddfloor at 225 is the only call here that receives it. It later
            ' feeds the characteristic text and the multiplier at 415.
            Dim id As Integer = 0

            ' With a Nothing or empty rule list no deduction sets are gathered, and every
            ' interElem collection keeps the value WallInterElem gives it.
            If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
                If arrRule.Contains(MessageModule.CalcSecondSolid(7636)) Then '扣除和墙相交的砖垛
                    ' FilterIntersectElement narrows the class-wide collection to the elements
                    ' that intersect curEle, so only touching piers count toward isHaveInterZD.
                    interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                    If Not interElem.colInterZD Is Nothing AndAlso interElem.colInterZD.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(7518)) Then
                    interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                    If Not interElem.colInterMTJ Is Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If
                ' Either of two rule keys enables the same DLJC deduction; the same pattern
                ' applies to the TXJC keys at 109.
                If arrRule.Contains(MessageModule.CalcSecondSolid(7532)) OrElse arrRule.Contains(MessageModule.CalcSecondSolid(7556)) Then
                    interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                    If Not interElem.colInterDLJC Is Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If

                If arrRule.Contains(MessageModule.CalcSecondSolid(7602)) Then
                    interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                    If Not interElem.colInterJSJ Is Nothing AndAlso interElem.colInterJSJ.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(7614)) Then
                    interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                    If Not interElem.colInterJCL Is Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(7480)) OrElse arrRule.Contains(MessageModule.CalcSecondSolid(7504)) Then
                    interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                    If Not interElem.colInterTXJC Is Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If

                If arrRule.Contains(MessageModule.CalcSecondSolid(10946)) Then
                    interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                    If Not interElem.colInterSBJC Is Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If

                ' Pole collections are not filtered by intersection here; the whole class-level
                ' collection is taken when its rule is enabled.
                If arrRule.Contains(MessageModule.CalcSecondSolid(7570)) Then
                    colKPole1 = colKPole
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(7582)) Then
                    colQPole1 = colQPole
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(14850)) Then
                    colGPole1 = colGPole
                End If

                ' The three optional pole sets are chained through colKPole2 into
                ' interElem.colInterPole, so any subset of the three rules can be active.
                AddTwoCollection(colKPole1, colQPole1, colKPole2)
                AddTwoCollection(colKPole2, colGPole1, interElem.colInterPole)
                If arrRule.Contains(MessageModule.CalcSecondSolid(4660)) Then
                    interElem.colInterTWall = colTwall
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(4710)) Then
                    ' Rectangular walls use the class-level colQwall, while other walls use the
                    ' colQWall1 passed in by the caller.
                    If isRectWall Then
                        interElem.colInterQWall = colQwall
                    Else
                        interElem.colInterQWall = colQWall1
                    End If
                End If
                AddTwoCollection(interElem.colInterTWall, interElem.colInterQWall, colYZ1)
                ' The girder rule enables both the class-level girder set used by
                ' GetQQIntersectVolume and the caller's colGirder1/colGirder2 used by the analytic
                ' route.
                If arrRule.Contains(MessageModule.CalcSecondSolid(4702)) Then
                    interElem.colInterGirder = colGirder
                    interElem.listInterRFQGirder = colRFQGirder
                    colGL1 = colGirder1
                    colGL2 = colGirder2
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(4678)) Then
                    interElem.colInterBoard = colFloor
                    colBoard1 = colFloor1
                    colBoard2 = colFloor2
                End If
                ' isVar3 is later passed to GetWallOverGirderBoardPlyByEntity and CalcSubLTJ1.
                If arrRule.Contains(MessageModule.CalcSecondSolid(34232)) Then
                    isVar3 = True
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(29280)) Then
                    colQLQZ1 = colQL
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(15868)) Then
                    colFLFZ1 = colFL
                End If
                ' QL, FL, GL and CT sets are chained in turn through colQLFL and colFZFZ1 into
                ' interElem.colInterQFGC; colCT2 is then passed with it in a second call.
                AddTwoCollection(colQLQZ1, colFLFZ1, colQLFL)
                If arrRule.Contains(MessageModule.CalcSecondSolid(15640)) Then
                    colGLFZ1 = colGL
                End If
                AddTwoCollection(colQLFL, colGLFZ1, colFZFZ1)
                If arrRule.Contains(MessageModule.CalcSecondSolid(15630)) Then
                    colCTFZ1 = colCT1
                    colCTFZ2 = colCT2
                End If
                AddTwoCollection(colFZFZ1, colCTFZ1, interElem.colInterQFGC)
                AddTwoCollection(Nothing, colCTFZ2, interElem.colInterQFGC)

                If arrRule.Contains(MessageModule.CalcSecondSolid(4690)) Then '门窗扣墙体体积
                    colMCD1 = colMCD
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(12894)) Then '扣除与楼梯平台相交的体积
                    interElem.colInterStairsLanding = colStairsLanding
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(11426)) Then
                    interElem.colInterLJY = colLJY
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(11030)) Then
                    interElem.colInterYZZ = colYZZ
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(11042)) Then
                    interElem.colInterYZL = colYZL
                End If
                ' Both the YZQ and YZNEQ rules copy into the same interElem.colInterYZQ, so they
                ' feed one deduction set.
                If arrRule.Contains(MessageModule.CalcSecondSolid(11054)) Then
                    CopyCollection(colYZQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(11066)) Then
                    CopyCollection(colYZNEQ, interElem.colInterYZQ)
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(11082)) Then
                    interElem.colInterYZB = colYZB
                End If
                ' The YZYTB, YZKTB and YZLT rules also set isHaveInterZD, which forces the
                ' solid-intersection route for rectangular walls.
                If arrRule.Contains(MessageModule.CalcSecondSolid(11094)) Then
                    interElem.colInterYZYTB = colYZYTB
                    If Not interElem.colInterYZYTB Is Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If
                If arrRule.Contains(MessageModule.CalcSecondSolid(11110)) Then
                    interElem.colInterYZKTB = colYZKTB
                    If Not interElem.colInterYZKTB Is Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If

                If arrRule.Contains(MessageModule.CalcSecondSolid(11126)) Then
                    interElem.colInterYZLT = colYZLT
                    If Not interElem.colInterYZLT Is Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                        isHaveInterZD = True
                    End If
                End If
            End If

            ' Nothing is computed unless zcHeight exceeds QTCGCondition; otherwise calcResult
            ' keeps its incoming values and only the deduction check at 420 runs.
            If zcHeight > QTCGCondition Then
                If QTCGZJCCondition > 0 Then
                    ' Only when QTCGZJCCondition is positive does the remark receive the
                    ' GetAddfloor text. The characteristic is also rebuilt from the incoming
                    ' characteristic and id.
                    calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(QTCGCondition), QTCGZJCCondition, CGAddFloorMethod.mode, id) & MessageModule.CalcSecondSolid(4626)
                    calcResult.characteristic = characteristic & MessageModule.CalcSecondSolid(11392) & id & MessageModule.CalcSecondSolid(4646)
                End If
                If isRectWall Then
                    If Not isHaveInterZD Then
                        Dim colNoneForYZ As New Collection
                        Dim interVarYZZ As Double = 0
                        Dim interVarYZL As Double = 0
                        Dim interVarYZQ As Double = 0
                        Dim interVarYZNEQ As Double = 0
                        Dim interVarYZB As Double = 0
                        Dim interVarPole As Double = 0
                        Dim subPoleArr() As GraphicsBlock = Nothing
                        Dim colZCYZ As New Collection
                        Dim colTYZ As New Collection
                        Dim intLenArea As Double = 0
                        ' colSubVolPole is a class-level collection and is replaced with an empty
                        ' one on every analytic-route call, before the sub-pole helper runs.
                        colSubVolPole = New Collection
                        ' Fills the YZ and pole deduction volumes, the sub-pole block array and
                        ' the YZ helper collections (colNoneForYZ, colZCYZ, colTYZ) that the later
                        ' helpers reuse.
                        GetQWallSubPoleAndYZVol(interElem.colInterYZL, interElem.colInterPole, ZPly, isVolUltra,
                                                subPoleArr, interVarYZL, interVarPole, colNoneForYZ, colZCYZ, colTYZ, colFormulaVol,
                                                interVarYZQ, interElem.colInterYZQ, interVarYZB, interElem.colInterYZB, interVarYZNEQ, interVarYZZ, interElem.colInterYZZ)
                        Dim gtjArr() As GraphicsBlock = Nothing
                        '过门石
                        Dim guoMSVol As Double
                        ' First length deduction, for T walls; it also returns gtjArr blocks and
                        ' guoMSVol. The second call at 292 adds the Q-wall deduction.
                        Dim subLen As Double = CalcSubLen(interElem.colInterTWall, CurGraphy, ZPly, isVolUltra, isQdOrDe, subPoleArr, colNoneForYZ, gtjArr, guoMSVol, colFormulaVol)
                        ' Appends each gtjArr block to subPoleArr, growing it by one each time.
                        ' For example, a length-2 array becomes length 3 and the block lands at
                        ' index 2; a Nothing array first becomes length 1.
                        If Not gtjArr Is Nothing Then
                            For Each item As GraphicsBlock In gtjArr
                                If subPoleArr Is Nothing Then
                                    ReDim subPoleArr(0)
                                Else
                                    ReDim Preserve subPoleArr(subPoleArr.Length)
                                End If
                                subPoleArr(subPoleArr.Length - 1) = item
                            Next
                        End If

                        Dim isHaveGTJ As Boolean = False
                        ' interY is the height removed where girders or boards sit over the wall,
                        ' and interFormulaY is its formula text. It needs the merged subPoleArr
                        ' built just above.
                        interY = GetWallOverGirderBoardPlyByEntity(curEle, ZPly, isVar3, isVolUltra, 1, isHaveGTJ, colGL1, colBoard1, subPoleArr, colNoneForYZ, otherVarArr, colFormulaVol, interFormulaY)
                        Dim otherPolyCurveVol As Double = 0
                        '和楼梯平台栏杆的相交
                        interVarStairLanding = GetWallOverStairsLanding1(curEle, ZPly, isVolUltra, interElem.colInterStairsLanding,
                                                                  colMCD1, colTYZ, subPoleArr, colNoneForYZ,
                                                                  otherVarArr, otherPolyCurveVol, colFormulaVol)
                        ' otherPolyCurveVol already holds the stair-landing helper's output and
                        ' now also accumulates the CalcGZZMYCVol volume.
                        otherPolyCurveVol += CalcGZZMYCVol(curSolid, colZCYZ, isVolUltra, colBoard1, colGL1, colMCD1, colFormulaVol)

                        ' The solid is cut only for the intersection volumes computed next; the
                        ' gross volume at 369 still uses the length × height formula.
                        Dim interExeQwallAndGirderCTVol As Solid = curSolid
                        If CGVolMethod.mode = MessageModule.CalcSecondSolid(7274) Then '需要扣除窗台表面和外墙皮交界线平面上部体积
                            ' Revit works in feet, so millimetres are divided by 304.8.
                            ' CutWithHalfSpace keeps the part on the positive side of the plane,
                            ' which is the part above it since the normal is +Z. For example, 3000
                            ' + 3600 = 6600 mm gives a plane at about 21.65 ft.
                            Dim plane1 As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                            interExeQwallAndGirderCTVol = BooleanOperationsUtils.CutWithHalfSpace(interExeQwallAndGirderCTVol, plane1)
                        End If

                        Dim interGirderQYVar As Double = 0
                        Dim interBoardQYVar As Double = 0
                        Dim interLJYQYVar As Double = 0
                        Dim interBJYQYVar As Double = 0
                        Dim interQFGQYVar As Double = 0
                        ' Returns the girder, board, LJY, BJY and QFG overlap volumes through its
                        ' arguments and adds their formula parts to colFormulaVol.
                        GetQQIntersectVolume(interExeQwallAndGirderCTVol, interElem.colInterPole, interElem.colInterTWall,
                                             colGL1, colBoard1, colGL2, colBoard2, interElem.colInterLJY,
                                             interElem.colInterBJY, colCTFZ2,
                                             interGirderQYVar, interBoardQYVar, interLJYQYVar, interBJYQYVar,
                                             interQFGQYVar, colFormulaVol, countItem)
                        '分割后的柱角
                        Dim subColQYParamArr As New List(Of QFGParam)
                        Dim subLTJColParamArr As New List(Of QFGParam)
                        Dim subQFGWaiParamArr As New List(Of QFGParam)
                        Dim subQFGNeiParamArr As New List(Of QFGParam)
                        ' Starts True, and CalcSubLTJ1 receives it; its value at 370 decides
                        ' between the four split corner totals and the single QFGC intersection
                        ' volume.
                        Dim isHaveLTJ As Boolean = True
                        CalcSubLTJ1(isVar3, ZPly, interElem.colInterQFGC, colMCD1, colGL1, colTYZ, subColQYParamArr, subLTJColParamArr, subQFGWaiParamArr, subQFGNeiParamArr, colNoneForYZ, isHaveLTJ, colFormulaVol, isVolUltra)
                        subLen += CalcSubLen(interElem.colInterQWall, CurGraphy, ZPly, isVolUltra, isQdOrDe, subPoleArr, colNoneForYZ, Nothing, guoMSVol, colFormulaVol)
                        Dim subColQYVolTotal As Double = 0
                        Dim subLTJColVolTotal As Double = 0
                        Dim subQFGWaiVolTotal As Double = 0
                        Dim subQFGNeiVolTotal As Double = 0
                        ' Each call returns formula text and puts the summed volume into its
                        ' second argument; these totals are subtracted at 372–378 without further
                        ' scaling.
                        Dim ltjColFormula As String = ReturnSubQFGCtFormula(subLTJColParamArr, subLTJColVolTotal)
                        Dim colQYFormula As String = ReturnSubQFGCtFormula(subColQYParamArr, subColQYVolTotal)
                        Dim qfgWaiFormula As String = ReturnSubQFGCtFormula(subQFGWaiParamArr, subQFGWaiVolTotal)
                        Dim qfgNeiFormula As String = ReturnSubQFGCtFormula(subQFGNeiParamArr, subQFGNeiVolTotal)

                        '扣除门窗洞口的体积
                        Dim holeArea As Double = 0
                        Dim intDoorFormula As String = ""
                        Dim intMjFormula As String = ""
                        Dim windowHighCollFormula As String = ""
                        Dim interQKAddFormula As String = ""
                        Dim colDoorWidth() As Double = Nothing
                        Dim colDoorHeight() As Double = Nothing
                        Dim dWindowWidth() As Double = Nothing
                        Dim dWindowHeight() As Double = Nothing
                        Dim colHoleLen() As Double = Nothing
                        Dim colMoveHeight() As Double = Nothing
                        Dim dDoorArea() As Double = Nothing
                        Dim dWindowArea() As Double = Nothing
                        Dim dWindowHoleLen() As Double = Nothing
                        Dim doorWindowCollFormula As String = "" '门窗洞口计算式
                        ' The isVolUltra path uses the CG variant with PubModule.CGCondition, and
                        ' in that case doorWindowCollFormula and windowHighCollFormula stay empty.
                        If isVolUltra Then
                            CalcCGDoorWidthHeight(curEle, colMCD1, PubModule.CGCondition, colDoorWidth, colDoorHeight, dWindowWidth, dWindowHeight, colHoleLen, colMoveHeight, dDoorArea, dWindowArea, dWindowHoleLen, holeArea, 0, 0)
                        Else
                            CalcDoorWidthHeight(colMCD1, curEle, colDoorWidth, colDoorHeight, dWindowWidth, dWindowHeight, colHoleLen, colMoveHeight, holeArea, doorWindowCollFormula, dDoorArea, dWindowArea, dWindowHoleLen, colFormulaVol, Nothing, Nothing, Nothing, 0, 0, windowHighCollFormula)
                        End If

                        ' Removes the last character of each returned door or window formula
                        ' before it is spliced into the total formula.
                        If Not colDoorWidth Is Nothing OrElse Not dDoorArea Is Nothing Then
                            intDoorFormula = ReturnDoorWindowFormula(colDoorWidth, colDoorHeight, dDoorArea)
                            intDoorFormula = intDoorFormula.Substring(0, intDoorFormula.Length - 1)
                        Else
                            intDoorFormula = ""
                        End If
                        If Not dWindowWidth Is Nothing OrElse Not dWindowArea Is Nothing Then
                            intMjFormula = ReturnDoorWindowFormula(dWindowWidth, dWindowHeight, dWindowArea)
                            intMjFormula = intMjFormula.Substring(0, intMjFormula.Length - 1)
                        Else
                            intMjFormula = ""
                        End If
                        If Not colHoleLen Is Nothing OrElse Not dWindowHoleLen Is Nothing Then
                            If Not colHoleLen Is Nothing Then
                                For i As Integer = 0 To colHoleLen.Length - 1
                                    ' Only holes whose area exceeds volHoleCondition (in square
                                    ' metres, scaled to mm²) are added. With 0.3 the limit is
                                    ' 300000 mm²: a 600 × 400 hole (240000) is ignored and 600 ×
                                    ' 600 (360000) is added. colMoveHeight must be at least as
                                    ' long as colHoleLen.
                                    If colHoleLen(i) * colMoveHeight(i) > volHoleCondition * 1000 * 1000 Then
                                        holeArea += colHoleLen(i) * colMoveHeight(i)
                                    End If
                                Next
                            End If
                            If Not dWindowHoleLen Is Nothing Then
                                For i As Integer = 0 To dWindowHoleLen.Length - 1
                                    ' Window hole entries are already areas, so they are compared
                                    ' with the same threshold directly.
                                    If dWindowHoleLen(i) > volHoleCondition * 1000 * 1000 Then
                                        holeArea += dWindowHoleLen(i)
                                    End If
                                Next
                            End If
                            interQKAddFormula = ReturnHoleFormula(colHoleLen, colMoveHeight, dWindowHoleLen, volHoleCondition * 1000 * 1000)
                            If Not interQKAddFormula Is Nothing AndAlso interQKAddFormula.Length > 0 Then
                                interQKAddFormula = interQKAddFormula.Substring(0, interQKAddFormula.Length - 1)
                            End If
                        Else
                            interQKAddFormula = ""
                        End If

                        ' The formula and result are reset here so that the += at 369 starts from
                        ' zero.
                        calcResult.formula = ""
                        calcResult.result = 0

                        ' When no height is left above the threshold, the result stays 0 with an
                        ' empty formula. The deduction check is recorded here and the method
                        ' exits, skipping the split step at 413 and the call at 420.
                        If height - interY - QTCGCondition <= 0 Then '总高-板后高-勾缝-腰线后无腰线
                            GetDedectionsCheckContent(curEle, colFormulaVol, CurType, countItem, calcResult)
                            Exit Sub
                        End If

                        '窗台面上的腰线需要勾缝
                        calcResult.formula &= MessageModule.CalcSecondSolid(33198) & CTDbl(wallLen / 1000) & MessageModule.CalcSecondSolid(4762) & CTDbl(intLenArea / 1000) & MessageModule.CalcSecondSolid(25452) & CTDbl(subLen / 1000) & MessageModule.CalcSecondSolid(25468) & CTDbl(tempHeight / 1000) & interFormulaY & MessageModule.CalcSecondSolid(4064) & CTDbl(VolCGCondition / 1000) & MessageModule.CalcSecondSolid(34244) & intDoorFormula & MessageModule.CalcSecondSolid(34264) & doorWindowCollFormula & MessageModule.CalcSecondSolid(33232) & interQKAddFormula & MessageModule.CalcSecondSolid(5344) & windowHighCollFormula & MessageModule.CalcSecondSolid(16478) & intMjFormula & MessageModule.CalcSecondSolid(33264) & CTDbl(ZPly / 1000) & MessageModule.CalcSecondSolid(23640) & CTDbl(interVarYZZ / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23026) & CTDbl(interVarYZL / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23046) & CTDbl(interVarYZQ / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23066) & CTDbl(interVarYZNEQ / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23090) & CTDbl(interVarYZB / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14130) & CTDbl(interVarPole / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(28882) & CTDbl(otherPolyCurveVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(25512) & CTDbl(guoMSVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14166) & CTDbl(interGirderQYVar / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14200) & CTDbl(interBoardQYVar / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34304) & CTDbl(interLJYQYVar / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(30988) & CTDbl(interQFGQYVar / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34324) & CTDbl(interVarStairLanding / 1000 / 1000 / 1000)
                        ' ((wallLen − intLenArea − subLen) × (tempHeight − interY −
                        ' VolCGCondition) − holeArea) × ZPly, minus every deduction volume, in mm³
                        ' then converted. For example, 6000 − 0 − 400 = 5600, 4500 − 120 − 3600 =
                        ' 780, × 240 = 1048320000 mm³ = 1.04832 m³.
                        calcResult.result += (((wallLen - intLenArea - subLen) * (tempHeight - interY - VolCGCondition) - holeArea) * ZPly - interVarYZZ - interVarYZL - interVarYZQ - interVarYZNEQ - interVarYZB - interVarPole - otherPolyCurveVol - guoMSVol - interGirderQYVar - interBoardQYVar - interLJYQYVar - interVarStairLanding - interQFGQYVar) / 1000 / 1000 / 1000
                        If isHaveLTJ Then
                            calcResult.formula &= MessageModule.CalcSecondSolid(34346) & colQYFormula & MessageModule.CalcSecondSolid(34364)
                            calcResult.result -= subColQYVolTotal
                            calcResult.formula &= MessageModule.CalcSecondSolid(34370) & ltjColFormula & MessageModule.CalcSecondSolid(34364)
                            calcResult.result -= subLTJColVolTotal
                            calcResult.formula &= MessageModule.CalcSecondSolid(34388) & qfgWaiFormula & MessageModule.CalcSecondSolid(34364)
                            calcResult.result -= subQFGWaiVolTotal
                            calcResult.formula &= MessageModule.CalcSecondSolid(34406) & qfgNeiFormula & MessageModule.CalcSecondSolid(34364)
                            calcResult.result -= subQFGNeiVolTotal
                        Else
                            ' When no split corners were produced, the second GetQQIntersectVolume
                            ' overload is used and only its QFGC volume is deducted.
                            Dim wallQWT As WallVolInfo = GetQQIntersectVolume(interExeQwallAndGirderCTVol, interElem, colFormulaVol, isQdOrDe, countItem)
                            calcResult.formula &= MessageModule.CalcSecondSolid(34424) & CTDbl(wallQWT.interQFGCVol / 1000 / 1000 / 1000)
                            calcResult.result -= wallQWT.interQFGCVol / 1000 / 1000 / 1000
                        End If
                    Else
                        ' Pier-like blocks cannot be handled by the length-based formula, so their
                        ' deductions come from solid intersections against the wall solid.
                        Dim curQWallSolid As Solid = curSolid
                        If CGVolMethod.mode = MessageModule.CalcSecondSolid(7274) Then '需要扣除窗台表面和外墙皮交界线平面上部体积
                            Dim plane1 As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                            curQWallSolid = BooleanOperationsUtils.CutWithHalfSpace(curQWallSolid, plane1)
                        End If

                        '=类墙头
                        Dim wallQWT As WallVolInfo = GetQQIntersectVolume(curQWallSolid, interElem, colFormulaVol, isQdOrDe, countItem)
                        calcResult.formula = MessageModule.CalcSecondSolid(33432) & CTDbl(wallLen / 1000) & MessageModule.CalcSecondSolid(34650) & CTDbl(tempHeight / 1000) & MessageModule.CalcSecondSolid(4064) & CTDbl(VolCGCondition / 1000) & MessageModule.CalcSecondSolid(34136) & CTDbl(ZPly / 1000) & MessageModule.CalcSecondSolid(23640) & CTDbl(wallQWT.interYZZVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23026) & CTDbl(wallQWT.interYZLVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23046) & CTDbl(wallQWT.interYZQVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23066) & CTDbl(wallQWT.interYZNEQVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23090) & CTDbl(wallQWT.interYZBVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33344) & CTDbl(wallQWT.interYZYTBVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33368) & CTDbl(wallQWT.interYZKTBVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33392) & CTDbl(wallQWT.interYZLTVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33414) & CTDbl(wallQWT.interZDVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14130) & CTDbl(wallQWT.interPoleVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(13984) & CTDbl(wallQWT.interMTJVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14028) & CTDbl(wallQWT.interJSJVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14048) & CTDbl(wallQWT.interJCLVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14090) & CTDbl(wallQWT.interSBJCVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14068) & CTDbl(wallQWT.interTXJCVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14006) & CTDbl(wallQWT.interDLJCVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33286) & CTDbl(wallQWT.InterRFQPoleVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14182) & CTDbl(wallQWT.interTWallVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14166) & CTDbl(wallQWT.interGirderVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33308) & CTDbl(wallQWT.InterRFQGirderVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14200) & CTDbl(wallQWT.interBoardVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34424) & CTDbl(wallQWT.interQFGCVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(28336) & CTDbl(wallQWT.interMCDVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34448) & CTDbl(wallQWT.interQWallVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34324) & CTDbl(wallQWT.interStairsLanding / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34304) & CTDbl(wallQWT.interLJYVol / 1000 / 1000 / 1000)
                        ' The gross volume is still wallLen × (tempHeight − VolCGCondition) ×
                        ' ZPly; the cut solid only bounds the intersection volumes that are
                        ' subtracted from it.
                        calcResult.result = (wallLen * (tempHeight - VolCGCondition) * ZPly - (wallQWT.interYZZVol + wallQWT.interYZLVol + wallQWT.interYZQVol + wallQWT.interYZNEQVol + wallQWT.interYZBVol + wallQWT.interYZYTBVol + wallQWT.interYZKTBVol + wallQWT.interYZLTVol + wallQWT.interZDVol + wallQWT.interPoleVol + wallQWT.InterRFQPoleVol + wallQWT.interMTJVol + wallQWT.interJSJVol + wallQWT.interTWallVol + wallQWT.interGirderVol + wallQWT.InterRFQGirderVol + wallQWT.interJCLVol + wallQWT.interSBJCVol + wallQWT.interDLJCVol + wallQWT.interBoardVol + wallQWT.interQFGCVol + wallQWT.interTXJCVol + wallQWT.interMCDVol + wallQWT.interQWallVol + wallQWT.interStairsLanding + wallQWT.interLJYVol)) / 1000 / 1000 / 1000
                    End If
                Else
                    ' Non-rectangular walls take their gross volume from the solid itself rather
                    ' than from length × height.
                    Dim curGirderSolid As Solid = curSolid
                    If CGVolMethod.mode = MessageModule.CalcSecondSolid(7274) Then '需要扣除窗台表面和外墙皮交界线平面上部体积
                        Dim plane1 As Plane = RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + CGCondition) / 304.8))
                        curGirderSolid = BooleanOperationsUtils.CutWithHalfSpace(curGirderSolid, plane1)
                    End If

                    '==总都算量
                    Dim zcVolume As Double = 0
                    If Not curGirderSolid Is Nothing Then
                        ' Solid.Volume is in cubic feet, and multiplying by 0.3048 three times
                        ' gives cubic metres. If the cut returns Nothing, the gross volume stays
                        ' 0.
                        zcVolume = (curGirderSolid.Volume * 0.3048 * 0.3048 * 0.3048)
                    End If
                    '==类墙头
                    Dim wallQWT As WallVolInfo = GetQQIntersectVolume(curGirderSolid, interElem, colFormulaVol, isQdOrDe, countItem)
                    calcResult.formula = MessageModule.CalcSecondSolid(7666) & CTDbl(zcVolume) & MessageModule.CalcSecondSolid(23640) & CTDbl(wallQWT.interYZZVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23026) & CTDbl(wallQWT.interYZLVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23046) & CTDbl(wallQWT.interYZQVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23066) & CTDbl(wallQWT.interYZNEQVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(23090) & CTDbl(wallQWT.interYZBVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33344) & CTDbl(wallQWT.interYZYTBVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33368) & CTDbl(wallQWT.interYZKTBVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33392) & CTDbl(wallQWT.interYZLTVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33414) & CTDbl(wallQWT.interZDVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14130) & CTDbl(wallQWT.interPoleVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(13984) & CTDbl(wallQWT.interMTJVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14028) & CTDbl(wallQWT.interJSJVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14048) & CTDbl(wallQWT.interJCLVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14090) & CTDbl(wallQWT.interSBJCVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14068) & CTDbl(wallQWT.interTXJCVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14006) & CTDbl(wallQWT.interDLJCVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33286) & CTDbl(wallQWT.InterRFQPoleVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14182) & CTDbl(wallQWT.interTWallVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14166) & CTDbl(wallQWT.interGirderVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(33308) & CTDbl(wallQWT.InterRFQGirderVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(14200) & CTDbl(wallQWT.interBoardVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34424) & CTDbl(wallQWT.interQFGCVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(28336) & CTDbl(wallQWT.interMCDVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34448) & CTDbl(wallQWT.interQWallVol / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34324) & CTDbl(wallQWT.interStairsLanding / 1000 / 1000 / 1000) & MessageModule.CalcSecondSolid(34304) & CTDbl(wallQWT.interLJYVol / 1000 / 1000 / 1000)
                    ' zcVolume is already in m³, so only the intersection sum, which is in mm³, is
                    ' divided by 1000 three times.
                    calcResult.result = zcVolume - (wallQWT.interYZZVol + wallQWT.interYZLVol + wallQWT.interYZQVol + wallQWT.interYZNEQVol + wallQWT.interYZBVol + wallQWT.interYZYTBVol + wallQWT.interYZKTBVol + wallQWT.interYZLTVol + wallQWT.interZDVol + wallQWT.interPoleVol + wallQWT.InterRFQPoleVol + wallQWT.interTWallVol + wallQWT.interGirderVol + wallQWT.InterRFQGirderVol + wallQWT.interMTJVol + wallQWT.interJSJVol + wallQWT.interJCLVol + wallQWT.interSBJCVol + wallQWT.interBoardVol + wallQWT.interQFGCVol + wallQWT.interTXJCVol + wallQWT.interDLJCVol + wallQWT.interMCDVol + wallQWT.interQWallVol + wallQWT.interStairsLanding + wallQWT.interLJYVol) / 1000 / 1000 / 1000
                End If
                ' In split mode the formula is wrapped and the result is multiplied by id. For
                ' example, 0.5 m³ with id 3 gives 1.5; an id still at 0 makes the result 0.
                If cgSplitMethod.mode = MessageModule.CalcSecondSolid(7274) Then
                    calcResult.formula = MessageModule.CalcSecondSolid(8052) & calcResult.formula & MessageModule.CalcSecondSolid(11406) & id
                    calcResult.result *= id
                End If


            End If
            ' Records the deduction formula parts gathered in colFormulaVol for every route that
            ' did not already exit at 362.
            GetDedectionsCheckContent(curEle, colFormulaVol, CurType, countItem, calcResult)
        End If
    End Sub

#End Region
End Class
