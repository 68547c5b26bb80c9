' Computes the area of one wall and writes it into calcResult twice: as a readable formula string
' and as the numeric result. The rule names in arrRule decide which neighbouring element
' collections go into a TWallInterElem and which boolean switches are set. Several of these
' collections, when non-empty, mark the wall as intersecting. A rectangular wall with no
' intersection is measured from the two strips in wallSideObjs: side lengths times height, minus
' many deductions in mm². Every other wall is measured from its solid's faces, minus the
' per-element values of a TWallModuleInfo. Every path ends by passing the shared exclusion set
' colMC3DExcludeId to GetDedectionsCheckContent.
Imports CadLib
Imports CadLib.CadOperation
Imports CptLib.PubFunction
Imports CptLib.PubVar
Imports Autodesk.Revit.DB
Imports ComponentLib
Imports CptLib
Partial Public Class WallClass
    Inherits BaoWenDecorateBase


    '墙面积计算
    Private Sub CalcTWallArea(colFace As List(Of Face), colDtFace As List(Of Face), curSolid As Solid,
                                    wallSideObjs As Collection, arrRule As ArrayList, colTWall1 As Collection,
                                    colTWall2 As Collection, colGirder1 As Collection, colGirder2 As Collection,
                                    colFloor1 As Collection, colFloor2 As Collection, colYXParam As Collection,
                              colLJYParam As Collection, girderHeight As Double, onlyGirderHeight As Double,
                                    isHaveGirder As Boolean, rfqGirderVol As Double, subArea As Double, doorWindowHoleArea As Double,
                              dtjbDoorWindowArea As Double, wallPlyArea As Double, doorFormula As String, holeFormula As String, windowsFormula As String,
                             bayFormula As String, mlcFormula As String, colMCD3DCheckId As Collection, ByRef calcResult As CptLib.CalcResult, countItem As String)
        '定义外部的数据
        Dim tWallInterElem As New TWallInterElem

        ' isInterSect chooses the calculation path further down. It turns True when certain
        ' gathered collections, or either RFQ list, have items. A rectangular wall with it True is
        ' then measured from its solid instead of its side strips.
        Dim isInterSect As Boolean = False
        ' isClacDTArea is set by one rule and gates CalcDTLen and the GetWallDTGirderAreaByEntity
        ' calls. On the face-based path it also gates the colDtFace area.
        Dim isClacDTArea As Boolean = False 'true 需要计算吊筋
        Dim colInterKPole, colInterQPole, colInterGPole, tempPole As Collection
        Dim colTWallObj As Collection = Nothing
        Dim isHaveYZQ As Boolean = False
        Dim colGirder11, colGirder22 As Collection
        Dim isHaveRingGirder As Boolean = False
        Dim isHaveLintelGirder As Boolean = False
        Dim isHaveTQYX As Boolean = False
        Dim isHaveTYTG As Boolean = False
        ' tytgInsertTWallSideElevation stays 0 in this method, so the hanger-strip deduction below
        ' uses the full height.
        Dim tytgInsertTWallSideElevation As Double = 0
        Dim colFloor11, colFloor22 As Collection
        Dim colMCDParall, colHoleParall As Collection
        Dim isHaveMCD As Boolean = False
        Dim isHaveHole As Boolean = False
        Dim isHaveWallPlyRule As Boolean = False
        Dim doorFormulaStr As String = String.Empty
        Dim doorWindowHoleAreaHole As Double = 0
        Dim wallPlyGirderArea As Double = 0
        Dim colDTJBElem As Collection = Nothing
        Dim isHaveDTJB As Boolean = False
        Dim colInterYXParam As Collection = Nothing
        Dim colInterLJYParam As Collection = Nothing
        ' colMC3DExcludeId is shared by the helpers below. It is keyed by the id as a string, so
        ' Contains can test for an id before Add, and it finally goes to
        ' GetDedectionsCheckContent.
        Dim colMC3DExcludeId As Collection = New Collection
        ' With arrRule Nothing or empty, nothing is gathered and every rule switch stays False.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Each rule is tested by looking up a word by id and checking whether arrRule holds
            ' that exact string. This block and the similar ones store what FilterIntersectElement
            ' returns for curEle, and flag an intersection when it has items.
            If arrRule.Contains(GlobalResource.GetWordById(10960)) Then
                tWallInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If tWallInterElem.colInterZM IsNot Nothing AndAlso tWallInterElem.colInterZM.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(7636)) Then
                tWallInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If tWallInterElem.colInterZD IsNot Nothing AndAlso tWallInterElem.colInterZD.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(7518)) Then
                tWallInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If tWallInterElem.colInterMTJ IsNot Nothing AndAlso tWallInterElem.colInterMTJ.Count > 0 Then
                    isInterSect = True
                End If
            End If
            ' Either of two rule words selects the same DLJC collection, so having both rules
            ' still assigns it once.
            If arrRule.Contains(GlobalResource.GetWordById(7532)) OrElse arrRule.Contains(GlobalResource.GetWordById(7556)) Then
                tWallInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If tWallInterElem.colInterDLJC IsNot Nothing AndAlso tWallInterElem.colInterDLJC.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(7602)) Then
                tWallInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If tWallInterElem.colInterJSJ IsNot Nothing AndAlso tWallInterElem.colInterJSJ.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(7614)) Then
                tWallInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If tWallInterElem.colInterJCL IsNot Nothing AndAlso tWallInterElem.colInterJCL.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(7480)) OrElse arrRule.Contains(GlobalResource.GetWordById(7504)) Then
                tWallInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If tWallInterElem.colInterTXJC IsNot Nothing AndAlso tWallInterElem.colInterTXJC.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(10946)) Then
                tWallInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If tWallInterElem.colInterSBJC IsNot Nothing AndAlso tWallInterElem.colInterSBJC.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(12828)) Then
                tWallInterElem.colInterTYTG = FilterIntersectElement(curEle, colTYTG, True)
                If tWallInterElem.colInterTYTG IsNot Nothing AndAlso tWallInterElem.colInterTYTG.Count > 0 Then
                    isInterSect = True
                End If
            End If
            ' Pole collections are picked per rule; a missing rule leaves colInterKPole,
            ' colInterQPole or colInterGPole as Nothing. This rule also supplies the RFQ pole
            ' list, which by itself can set isInterSect below.
            If arrRule.Contains(GlobalResource.GetWordById(7570)) Then
                colInterKPole = colKPole
                tWallInterElem.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains(GlobalResource.GetWordById(7582)) Then
                colInterQPole = colQPole
            End If
            If arrRule.Contains(GlobalResource.GetWordById(14850)) Then
                colInterGPole = colGPole
            End If
            ' The three pole collections go through AddTwoCollection in two steps: first into
            ' tempPole, then with colInterGPole into tWallInterElem.colInterPole. Any of them that
            ' is Nothing is passed on as Nothing.
            AddTwoCollection(colInterKPole, colInterQPole, tempPole)
            AddTwoCollection(tempPole, colInterGPole, tWallInterElem.colInterPole)
            If arrRule.Contains(GlobalResource.GetWordById(8316)) Then
                tWallInterElem.colInterHJD = colHJD
            End If
            ' Without this rule colTWallObj stays Nothing, and every later helper that receives it
            ' gets Nothing.
            If arrRule.Contains(GlobalResource.GetWordById(4660)) Then
                colTWallObj = colTwall
                tWallInterElem.colInterTWall1 = colTWall1
                tWallInterElem.colInterTWall2 = colTWall2
            End If
            ' Three separate rules below assign the same girder collections, and any one of them
            ' is enough to gather girders. The flag each sets (ring, lintel or TQYX) is what the
            ' helpers receive to tell them apart.
            If arrRule.Contains(GlobalResource.GetWordById(33142)) Then
                tWallInterElem.colInterGirder = colGirder
                tWallInterElem.listInterRFQGirder = colRFQGirder
                colGirder11 = colGirder1
                colGirder22 = colGirder2
                isHaveRingGirder = True
            End If
            If arrRule.Contains(GlobalResource.GetWordById(4702)) OrElse arrRule.Contains(GlobalResource.GetWordById(33160)) Then
                tWallInterElem.colInterGirder = colGirder
                tWallInterElem.listInterRFQGirder = colRFQGirder
                colGirder11 = colGirder1
                colGirder22 = colGirder2
                isHaveLintelGirder = True
            End If

            If arrRule.Contains(GlobalResource.GetWordById(33458)) Then
                tWallInterElem.colInterGirder = colGirder
                tWallInterElem.listInterRFQGirder = colRFQGirder
                colGirder11 = colGirder1
                colGirder22 = colGirder2
                isHaveTQYX = True
            End If

            ' Without this rule colFloor11 and colFloor22 stay Nothing, so the board deductions
            ' below receive no floors.
            If arrRule.Contains(GlobalResource.GetWordById(4678)) Then
                tWallInterElem.colInterBoard = colFloor
                colFloor11 = colFloor1
                colFloor22 = colFloor2
            End If
            ' The rule looked up with id 4690 appears in both this test and the next one, so it
            ' enables both the parallel MCD set and the parallel hole set.
            If arrRule.Contains(GlobalResource.GetWordById(33188)) OrElse arrRule.Contains(GlobalResource.GetWordById(4690)) Then
                colMCDParall = GetParalleMCD(colMC, curEle)
                isHaveMCD = True
            End If
            If arrRule.Contains(GlobalResource.GetWordById(15304)) OrElse arrRule.Contains(GlobalResource.GetWordById(4690)) Then
                colHoleParall = GetParalleMCD(colHole, curEle)
                isHaveHole = True
            End If
            ' isHaveYZQ can come from either of two rules; only the first of them also sets
            ' isHaveTYTG.
            If arrRule.Contains(GlobalResource.GetWordById(14926)) Then
                isHaveTYTG = True
                isHaveYZQ = True
            End If
            If arrRule.Contains(GlobalResource.GetWordById(33494)) Then
                isHaveYZQ = True
            End If
            ' colDTJBElem stays Nothing unless this rule is present; it is what GetJBLen measures
            ' below.
            If arrRule.Contains(GlobalResource.GetWordById(25614)) Then
                isHaveDTJB = True
                colDTJBElem = colDTJB
            End If
            If arrRule.Contains(GlobalResource.GetWordById(33508)) Then
                isClacDTArea = True
            End If
            ' wallPlyGirderArea takes the passed wallPlyArea here. The rectangular
            ' non-intersecting path later replaces it with either a recomputed side area or zero.
            If arrRule.Contains(GlobalResource.GetWordById(5282)) Then
                isHaveWallPlyRule = True
                wallPlyGirderArea = wallPlyArea
            End If
            ' The parallel MCD and hole collections, either of which may be Nothing, go to
            ' AddTwoCollection with colInterMCD as the third argument, so both kinds of opening
            ' reach later helpers through one field.
            AddTwoCollection(colMCDParall, colHoleParall, tWallInterElem.colInterMCD)
            If arrRule.Contains(GlobalResource.GetWordById(12992)) Then
                tWallInterElem.colInterYX = colYX
                colInterYXParam = colYXParam
            End If
            If arrRule.Contains(GlobalResource.GetWordById(11426)) Then
                tWallInterElem.colInterLJY = colLJY
                colInterLJYParam = colLJYParam
            End If
            If arrRule.Contains(GlobalResource.GetWordById(12894)) Then
                tWallInterElem.colInterStairsLanding = colStairsLanding
            End If
            ' Stairs are filtered like the first group and count toward isInterSect, while stairs
            ' landings above are taken as passed.
            If arrRule.Contains(GlobalResource.GetWordById(12908)) Then
                tWallInterElem.colInterStairs = FilterIntersectElement(curEle, colStairs, True)
                If tWallInterElem.colInterStairs IsNot Nothing AndAlso tWallInterElem.colInterStairs.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(11030)) Then
                tWallInterElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(GlobalResource.GetWordById(11042)) Then
                tWallInterElem.colInterYZL = colYZL
            End If
            ' This rule and the next both copy into the same colInterYZQ, so with both present it
            ' receives the contents of colYZQ and of colYZNEQ.
            If arrRule.Contains(GlobalResource.GetWordById(11054)) Then
                CopyCollection(colYZQ, tWallInterElem.colInterYZQ)
            End If
            If arrRule.Contains(GlobalResource.GetWordById(11066)) Then
                CopyCollection(colYZNEQ, tWallInterElem.colInterYZQ)
            End If
            If arrRule.Contains(GlobalResource.GetWordById(11082)) Then
                tWallInterElem.colInterYZB = colYZB
            End If
            ' Unlike the plain assignments above, these collections and colLB count toward
            ' isInterSect when they have items.
            If arrRule.Contains(GlobalResource.GetWordById(11094)) Then
                tWallInterElem.colInterYZYTB = colYZYTB
                If tWallInterElem.colInterYZYTB IsNot Nothing AndAlso tWallInterElem.colInterYZYTB.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(11110)) Then
                tWallInterElem.colInterYZKTB = colYZKTB
                If tWallInterElem.colInterYZKTB IsNot Nothing AndAlso tWallInterElem.colInterYZKTB.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(11126)) Then
                tWallInterElem.colInterYZLT = colYZLT
                If tWallInterElem.colInterYZLT IsNot Nothing AndAlso tWallInterElem.colInterYZLT.Count > 0 Then
                    isInterSect = True
                End If
            End If
            If arrRule.Contains(GlobalResource.GetWordById(15848)) Then
                tWallInterElem.colInterLB = colLB
                If tWallInterElem.colInterLB IsNot Nothing AndAlso tWallInterElem.colInterLB.Count > 0 Then
                    isInterSect = True
                End If
            End If

        End If
        ' An RFQ pole or girder list with items marks the wall as intersecting even when no
        ' filtered collection did, which sends a rectangular wall to the solid-based branch.
        If (tWallInterElem.listInterRFQPole IsNot Nothing AndAlso tWallInterElem.listInterRFQPole.Count > 0) OrElse (tWallInterElem.listInterRFQGirder IsNot Nothing AndAlso tWallInterElem.listInterRFQGirder.Count > 0) Then
            isInterSect = True
        End If

        '计算内墙体
        If isRectWall Then
            ' A rectangular wall with no intersection is measured from its two side strips: each
            ' side's length times the height, minus deductions in mm² gathered by the helper
            ' calls. Intersecting walls use the face-based branches below.
            If Not isInterSect Then
                Dim jbBlocks As GraphicsBlock() = Nothing
                Dim rfqFaceArea As Double
                Dim curSideEmt1 As GraphicsBlock = Nothing
                Dim curSideEmt2 As GraphicsBlock = Nothing
                Dim wallLen1 As Double
                Dim curEleID As String = ""
                Dim colDTJBDoor As Collection = Nothing
                Dim grinderDT As Collection = Nothing
                Dim colMCD3DSide As Collection = Nothing
                Dim tqZM As Double = 0
                Dim tqGirderArea As Double
                Dim mDtjbDt As Double = 0
                Dim mDtjbPoleSj As Double = 0
                Dim mDtjbPole As Double = 0
                Dim dtZongLen, tqWallArea, rfqArea, hdArea, tqStl, tqSt, tqGB As Double
                Dim dtLen1, dtMC1, gbInterRfq, girderInterRfq, wallLen2, tqGirderLen, dtZongMC, rqfDoorWindoArea As Double
                Dim wallReulLen1, dtLen2, dtMC2 As Double
                ' The strips are used only when wallSideObjs holds exactly two items; otherwise
                ' the side lengths stay 0 and only the other terms remain. Collection items are
                ' 1-based, so Item(1) is the first side.
                If wallSideObjs IsNot Nothing AndAlso wallSideObjs.Count = 2 Then
                    curSideEmt1 = CType(wallSideObjs.Item(1), GraphicsBlock)
                    ' A PolyLineBlock side on a Revit Wall is replaced by the object
                    ' GetIntOutWallObj1 returns before its length is measured.
                    If TypeOf (curSideEmt1) Is PolyLineBlock AndAlso TypeOf (curEle) Is Wall Then
                        curSideEmt1 = GetIntOutWallObj1(CType(curEle, Wall), curSideEmt1)
                    End If
                    ' CInt rounds the strip length to a whole number, so 3999.6 becomes 4000 and
                    ' the formula shows whole millimetres.
                    wallLen1 = CInt(curSideEmt1.CalcLen())
                    ' This first call per side passes isHaveTYTG, plus tqGirderLen through
                    ' dtZongMC and mDtjbDt, mDtjbPole, mDtjbPoleSj and tqZM, all subtracted from
                    ' the result later. The side-two call passes the same variables.
                    GetWallModuleGirderBoardAreaByEntity(curEle, isHaveRingGirder, isHaveLintelGirder,
                                                         isHaveTQYX, isHaveTYTG, False,
                                     PubModule.CGCondition, curSideEmt1, 1,
                                      colTWallObj, tWallInterElem.colInterYZL, tWallInterElem.colInterPole,
                                      tWallInterElem.colInterMCD, tWallInterElem.listInterRFQPole, tWallInterElem.colInterHJD,
                                      colGirder11, tWallInterElem.listInterRFQGirder, Nothing,
                                      Nothing, Nothing, Nothing, colDTJBDoor, tqGirderLen, tqGirderArea, girderInterRfq,
                                      gbInterRfq, dtZongLen, rfqArea, rqfDoorWindoArea, tqWallArea, dtZongMC,
                                      0, 0, 0, 0, New Collection, colMC3DExcludeId, mDtjbDt, tWallInterElem.colInterYZQ, mDtjbPole,
                                      tWallInterElem.colInterYZB, mDtjbPoleSj, tqZM,
                                      tWallInterElem.colInterYZZ)
                    ' This second call for the same side passes True in the TYTG position and
                    ' hands in floors, stairs landings and the YX and LJY parameters. It passes
                    ' zeros where the first call took its variables, and takes hdArea, tqSt, tqStl
                    ' and tqGB instead.
                    GetWallModuleGirderBoardAreaByEntity(curEle, isHaveRingGirder, isHaveLintelGirder,
                                                     isHaveTQYX, True, False,
                                     PubModule.CGCondition, curSideEmt1, 1,
                                      colTWallObj, tWallInterElem.colInterYZL,
                                      tWallInterElem.colInterPole, tWallInterElem.colInterMCD,
                                      tWallInterElem.listInterRFQPole, tWallInterElem.colInterHJD,
                                      colGirder11, tWallInterElem.listInterRFQGirder,
                                      colFloor11, tWallInterElem.colInterStairsLanding, colInterYXParam, colInterLJYParam, colDTJBDoor,
                                      0, 0, 0, 0, 0, 0, 0, 0, 0, hdArea, tqSt, tqStl, tqGB,
                                      colMC3DExcludeId, New Collection, 0, tWallInterElem.colInterYZQ, 0, tWallInterElem.colInterYZB, 0, 0,
                                      tWallInterElem.colInterYZZ)
                End If
                ' colDTJBDoor is cleared, so the side-two calls receive Nothing rather than the
                ' value left from side one.
                colDTJBDoor = Nothing
                wallReulLen1 = 0
                ' Side two repeats the same pair of calls on the second strip. Its length goes to
                ' wallReulLen1 and is added to wallLen1 in the result.
                If wallSideObjs IsNot Nothing AndAlso wallSideObjs.Count = 2 Then
                    curSideEmt2 = CType(wallSideObjs.Item(2), GraphicsBlock)
                    If TypeOf (curSideEmt2) Is PolyLineBlock AndAlso TypeOf (curEle) Is Wall Then
                        curSideEmt2 = GetIntOutWallObj1(CType(curEle, Wall), curSideEmt2)
                    End If
                    wallReulLen1 = CInt(curSideEmt2.CalcLen())
                    GetWallModuleGirderBoardAreaByEntity(curEle, isHaveRingGirder, isHaveLintelGirder,
                                                         isHaveTQYX, isHaveTYTG, False,
                                     PubModule.CGCondition, curSideEmt2, 1,
                                      colTWallObj, tWallInterElem.colInterYZL, tWallInterElem.colInterPole,
                                      tWallInterElem.colInterMCD, tWallInterElem.listInterRFQPole, tWallInterElem.colInterHJD,
                                      colGirder11, tWallInterElem.listInterRFQGirder, Nothing, Nothing, Nothing, Nothing,
                                      colDTJBDoor, tqGirderLen, tqGirderArea, girderInterRfq,
                                      gbInterRfq, dtZongLen, rfqArea, rqfDoorWindoArea, tqWallArea, dtZongMC,
                                      0, 0, 0, 0, New Collection, colMC3DExcludeId, mDtjbDt, tWallInterElem.colInterYZQ, mDtjbPole,
                                      tWallInterElem.colInterYZB, mDtjbPoleSj, tqZM,
                                      tWallInterElem.colInterYZZ)
                    GetWallModuleGirderBoardAreaByEntity(curEle, isHaveRingGirder, isHaveLintelGirder,
                                                     isHaveTQYX, True, False,
                                     PubModule.CGCondition, curSideEmt2, 1,
                                      colTWallObj, tWallInterElem.colInterYZL, tWallInterElem.colInterPole,
                                      tWallInterElem.colInterMCD, tWallInterElem.listInterRFQPole, tWallInterElem.colInterHJD,
                                      colGirder11, tWallInterElem.listInterRFQGirder, colFloor11,
                                      tWallInterElem.colInterStairsLanding, colInterYXParam, colInterLJYParam, colDTJBDoor,
                                      0, 0, 0, 0, 0, 0, 0, 0, 0, hdArea, tqSt, tqStl, tqGB,
                                      colMC3DExcludeId, New Collection, 0, tWallInterElem.colInterYZQ,
                                      0, tWallInterElem.colInterYZB, 0, 0, tWallInterElem.colInterYZZ)
                End If
                curEleID = SimplifyFormula(curEleID)
                Dim moduleInfo As TWallModuleInfo = Nothing

                ' Openings are handled only when the MCD or hole rule is on. The ids in
                ' colMCD3DCheckId join the exclusion set, the door formula and door-window-hole
                ' area are taken from the arguments, and GetTQIntersectArea1 is called with that
                ' set.
                If isHaveMCD OrElse isHaveHole Then
                    For Each tmpId As Integer In colMCD3DCheckId
                        ' Testing the key first stops Collection.Add from throwing on an id that
                        ' an earlier helper call or a repeated entry already added.
                        If Not colMC3DExcludeId.Contains(CStr(tmpId)) Then
                            colMC3DExcludeId.Add(tmpId, tmpId.ToString())
                        End If
                    Next

                    doorFormulaStr = mlcFormula
                    ' Without the opening rules doorFormulaStr stays empty and
                    ' doorWindowHoleAreaHole stays 0. With them the hole area is deducted twice,
                    ' so 1,800,000 mm² removes 3.6 m².
                    doorWindowHoleAreaHole = doorWindowHoleArea
                    moduleInfo = GetTQIntersectArea1(curSolid, isHaveRingGirder, isHaveLintelGirder,
                                               isHaveTQYX, isHaveTYTG, colFace, isClacDTArea, colDtFace, isHaveYZQ, tWallInterElem, colMC3DExcludeId, countItem)
                End If
                Dim totalDTJBDoorArea1 As Double = 0
                Dim intLen As Double = 0
                Dim jbTotalLen As Double = 0
                Dim totalDTJBDoorArea2 As Double = 0
                Dim dtjbPoleType As Integer
                ' The door and window area comes off the hanger strip only when openings are
                ' deducted (the isHaveMCD rule).
                If isHaveMCD Then
                    totalDTJBDoorArea2 = dtjbDoorWindowArea
                End If
                If isHaveDTJB Then
                    ' GetJBLen returns the hanger-strip length for the wall. intLen and
                    ' dtjbPoleType are passed in and read right after to size the deduction.
                    jbTotalLen = GetJBLen(colDTJBElem, tWallInterElem.colInterPole, colTWallObj, curEle,
                                                          ply, wallSideObjs, intLen, dtjbPoleType,
                                                          jbBlocks)
                    '高度-相交高度
                    If dtjbPoleType = 1 Then
                        ' For pole types 1, 2 and 3 the deduction is (length minus intersected
                        ' length) times height, minus the door-window area, converted from mm² to
                        ' m². For example, 5000 and 1000 at height 3000 with no doors give 12 m².
                        ' Any other type gives 0.
                        totalDTJBDoorArea1 = ((jbTotalLen - intLen) * (height - tytgInsertTWallSideElevation) - totalDTJBDoorArea2) / 1000 / 1000
                    ElseIf dtjbPoleType = 2 Then
                        totalDTJBDoorArea1 = ((jbTotalLen - intLen) * (height - tytgInsertTWallSideElevation) - totalDTJBDoorArea2) / 1000 / 1000
                    ElseIf dtjbPoleType = 3 Then
                        totalDTJBDoorArea1 = ((jbTotalLen - intLen) * (height - tytgInsertTWallSideElevation) - totalDTJBDoorArea2) / 1000 / 1000
                    Else
                        totalDTJBDoorArea1 = 0
                    End If
                End If
                Dim pDtLen As Double
                Dim dtGirderLen As Double
                Dim dtGirderArea As Double
                Dim dtColleJJ As Collection = Nothing
                ' CalcDTLen returns pDtLen, which is added to the side lengths and so multiplied
                ' by the height. For example, 600 mm at 3000 mm height adds 1.8 m².
                If isClacDTArea Then
                    Dim colGirderDT1 As Collection = Nothing
                    Dim colGirderDT2 As Collection = Nothing
                    pDtLen = CalcDTLen(colTWallObj, tWallInterElem.colInterPole, tWallInterElem.listInterRFQPole, colGirderDT1,
                                                     dtColleJJ,
                                                     colGirderDT2,
                                                     colMC3DExcludeId)
                    ' With isHaveYZQ the call receives the dtGirderLen, dtGirderArea, hdArea,
                    ' mDtjbDt, mDtjbPole, tqZM and tqGirderArea variables. Without it those
                    ' positions get literal zeros.
                    If isHaveYZQ Then
                        grinderDT = GetWallDTGirderAreaByEntity(curEle, colGirderDT1, 1, colGirder11,
                                                                tWallInterElem.listInterRFQGirder,
                                                                dtGirderLen, colFloor11,
                                                                Nothing,
                                                                tWallInterElem.colInterPole,
                                                                colGirderDT2, dtGirderArea,
                                                                hdArea,
                                                                colMC3DExcludeId, mDtjbDt, tWallInterElem.colInterYZQ,
                                                                mDtjbPole, tWallInterElem.colInterYZB, tqZM, tWallInterElem.colInterYZZ,
                                                                tqGirderArea, tWallInterElem.colInterYZL, 0, 0)
                    Else
                        grinderDT = GetWallDTGirderAreaByEntity(curEle, colGirderDT1, 1, colGirder11,
                                                                tWallInterElem.listInterRFQGirder, 0, colFloor11,
                                                                Nothing,
                                                                tWallInterElem.colInterPole,
                                                                colGirderDT2, 0,
                                                                0, colMC3DExcludeId, 0,
                                                                tWallInterElem.colInterYZQ, 0,
                                                                tWallInterElem.colInterYZB,
                                                                0, tWallInterElem.colInterYZZ,
                                                                0, tWallInterElem.colInterYZL, 0, 0)
                    End If

                End If

                ' These resets hold a deduction at 0 in both the formula and the result whenever
                ' the rule it belongs to is off.
                If Not isClacDTArea Then
                    pDtLen = 0
                    dtGirderArea = 0
                    dtGirderLen = 0
                End If
                If Not isHaveYZQ Then
                    dtGirderArea = 0
                    dtGirderLen = 0
                End If
                ' rqfDoorWindoArea comes from the first call for each side, but it counts only
                ' when isHaveTYTG is set.
                If isHaveTYTG = False Then
                    rqfDoorWindoArea = 0
                End If
                If Not isHaveDTJB Then
                    totalDTJBDoorArea1 = 0
                End If
                ' This overload of GetTQIntersectArea is called as a statement and receives
                ' tqWallArea, rfqArea and hdArea, which are subtracted below.
                GetTQIntersectArea(curSolid, isHaveRingGirder, isHaveLintelGirder, isHaveTQYX, isHaveTYTG, colFace,
                                              tWallInterElem.colInterPole, tWallInterElem.listInterRFQPole, colTWallObj,
                                              colGirder11, colGirder22,
                                              tWallInterElem.listInterRFQGirder, tqWallArea, colFloor11, colFloor22,
                                              rfqArea, hdArea, countItem)
                ' With the wall-ply rule the openings' side area is recomputed from dtColleJJ and
                ' grinderDT, then the width area is added twice and the inter-ply area once. For
                ' example, 200,000 + 300,000 × 2 + 50,000 = 850,000 mm², which adds 0.85 m² to the
                ' result.
                If isHaveWallPlyRule Then
                    AddTwoCollection(dtColleJJ, grinderDT, colMCD3DSide)
                    wallPlyGirderArea = GetMCDSideArea(curEle, tWallInterElem.colInterMCD, colMCD3DSide)
                    Dim widthArea As Double = 0
                    Dim interplyjjArea As Double = 0
                    Dim interPly As Double = 0
                    CalcDoorLen(tWallInterElem.colInterMCD, colMC3DExcludeId, 0, widthArea,
                                     interplyjjArea, 0, interPly)
                    wallPlyGirderArea = wallPlyGirderArea + widthArea * 2 + interplyjjArea
                Else
                    wallPlyGirderArea = 0
                End If

                ' moduleInfo is read for interTWallModule below. If the opening block did not
                ' fetch it, it is fetched here with the exclusion set as it now stands.
                If moduleInfo Is Nothing Then
                    '没有获取过吊筋依次获取
                    moduleInfo = GetTQIntersectArea1(curSolid, isHaveRingGirder, isHaveLintelGirder, isHaveTQYX, isHaveTYTG, colFace, isClacDTArea, colDtFace, isHaveYZQ, tWallInterElem, colMC3DExcludeId, countItem)
                End If
                ' The formula lays out the result's terms: lengths in metres inside the bracket
                ' times the height in metres, then each mm² deduction divided by 1,000,000.
                ' totalDTJBDoorArea1 is already in m², and interTWallModule is used as it is.
                If isHaveGirder Then
                    calcResult.formula =
                        "(" & CTDbl(wallLen1 / 1000) & "-" & CTDbl(dtLen1 / 1000) & "-" &
                        CTDbl(dtMC1 / 1000) & "+" & CTDbl(wallReulLen1 / 1000) & "-" & CTDbl(dtLen2 / 1000) & "-" &
                        CTDbl(dtMC2 / 1000) & "+" & CTDbl(pDtLen / 1000) & "-" & CTDbl(rfqFaceArea / 1000) &
                        "-" & CTDbl(wallLen2 / 1000) & "*2)*" & CTDbl(height / 1000) & "-" & doorFormulaStr &
                        "-" & CTDbl(doorWindowHoleAreaHole / 1000 / 1000 * 2) & "+" & CTDbl(wallPlyGirderArea / 1000 / 1000) & "-" & CTDbl(totalDTJBDoorArea1) &
                        "-" & CTDbl(tqZM / 1000 / 1000) & "-" & CTDbl(tqGirderArea / 1000 / 1000) & "-" & CTDbl(mDtjbDt / 1000 / 1000) &
                        "-" & CTDbl(mDtjbPoleSj / 1000 / 1000) & "-" & CTDbl(mDtjbPole / 1000 / 1000) & "-" & CTDbl(dtZongLen / 1000 / 1000) &
                        "-" & CTDbl(girderInterRfq / 1000 / 1000) & "-" & CTDbl(gbInterRfq / 1000 / 1000) & "-" & CTDbl(tqGirderLen / 1000 / 1000) &
                        "-" & CTDbl(dtGirderArea / 1000 / 1000) & "-" & CTDbl(dtGirderLen / 1000 / 1000) & "-" & CTDbl(rqfDoorWindoArea / 1000 / 1000) &
                        "-" & CTDbl(dtZongMC / 1000 / 1000) & "-" & CTDbl(rfqArea / 1000 / 1000) & "-" & CTDbl(tqWallArea / 1000 / 1000) &
                        "-" & CTDbl(hdArea / 1000 / 1000) & "-" & CTDbl(tqSt / 1000 / 1000) & "-" & CTDbl(tqStl / 1000 / 1000) &
                        "-" & CTDbl(tqGB / 1000 / 1000) & "-" & CTDbl(moduleInfo.interTWallModule)
                Else
                    '没有圈梁的带墙跟过梁的
                    calcResult.formula =
                        "(" & CTDbl(wallLen1 / 1000) & "-" & CTDbl(dtLen1 / 1000) & "-" &
                        CTDbl(dtMC1 / 1000) & "+" & CTDbl(wallReulLen1 / 1000) & "-" & CTDbl(dtLen2 / 1000) & "-" &
                        CTDbl(dtMC2 / 1000) & "+" & CTDbl(pDtLen / 1000) & "-" & CTDbl(rfqFaceArea / 1000) &
                        "-" & CTDbl(wallLen2 / 1000) & "*2)*" & CTDbl(height / 1000) & "-" & doorFormulaStr &
                        "-" & CTDbl(doorWindowHoleAreaHole / 1000 / 1000 * 2) & "+" & CTDbl(wallPlyGirderArea / 1000 / 1000) & "-" & CTDbl(totalDTJBDoorArea1) &
                        "-" & CTDbl(tqZM / 1000 / 1000) & "-" & CTDbl(tqGirderArea / 1000 / 1000) & "-" & CTDbl(mDtjbDt / 1000 / 1000) &
                        "-" & CTDbl(mDtjbPoleSj / 1000 / 1000) & "-" & CTDbl(mDtjbPole / 1000 / 1000) & "-" & CTDbl(dtZongLen / 1000 / 1000) &
                        "-" & CTDbl(girderInterRfq / 1000 / 1000) & "-" & CTDbl(gbInterRfq / 1000 / 1000) & "-" & CTDbl(tqGirderLen / 1000 / 1000) &
                        "-" & CTDbl(dtGirderArea / 1000 / 1000) & "-" & CTDbl(dtGirderLen / 1000 / 1000) & "-" & CTDbl(rqfDoorWindoArea / 1000 / 1000) &
                        "-" & CTDbl(dtZongMC / 1000 / 1000) & "-" & CTDbl(rfqArea / 1000 / 1000) & "-" & CTDbl(tqWallArea / 1000 / 1000) &
                        "-" & CTDbl(hdArea / 1000 / 1000) & "-" & CTDbl(tqSt / 1000 / 1000) & "-" & CTDbl(tqStl / 1000 / 1000) &
                        "-" & CTDbl(tqGB / 1000 / 1000) & "-" & CTDbl(moduleInfo.interTWallModule)
                End If
                ' Lengths in mm are divided by 1000 and multiplied by the height in metres. Every
                ' other term except totalDTJBDoorArea1 and interTWallModule is in mm² and divided
                ' by 1,000,000. For example, two 4000 mm sides at 3000 mm height with no
                ' deductions give 8 × 3 = 24 m².
                calcResult.result = ((wallLen1 + wallReulLen1) / 1000 _
                    - (dtLen1 + dtLen2 + dtMC1 + dtMC2) / 1000 _
                    - wallLen2 / 1000 _
                    + pDtLen / 1000 _
                    - rfqFaceArea / 1000 * 2) _
                    * (height / 1000) - doorWindowHoleAreaHole / 1000 / 1000 * 2 _
                    + wallPlyGirderArea / 1000 / 1000 _
                    - totalDTJBDoorArea1 _
                    - tqZM / 1000 / 1000 _
                    - tqGirderArea / 1000 / 1000 _
                    - mDtjbDt / 1000 / 1000 _
                    - mDtjbPoleSj / 1000 / 1000 _
                    - mDtjbPole / 1000 / 1000 _
                    - dtZongLen / 1000 / 1000 _
                    - girderInterRfq / 1000 / 1000 _
                    - gbInterRfq / 1000 / 1000 _
                    - tqGirderLen / 1000 / 1000 _
                    - dtGirderArea / 1000 / 1000 _
                    - dtGirderLen / 1000 / 1000 _
                    - rqfDoorWindoArea / 1000 / 1000 _
                    - dtZongMC / 1000 / 1000 _
                    - rfqArea / 1000 / 1000 _
                    - tqWallArea / 1000 / 1000 _
                    - hdArea / 1000 / 1000 _
                    - tqSt / 1000 / 1000 _
                    - tqStl / 1000 / 1000 _
                    - tqGB / 1000 / 1000 _
                    - moduleInfo.interTWallModule

            Else
                ' An intersecting rectangular wall uses the TWallModuleInfo overload of
                ' GetTQIntersectArea. Its per-element module values are subtracted as they are,
                ' with no unit division.
                Dim moduleinfo1 As TWallModuleInfo
                moduleinfo1 = GetTQIntersectArea(curSolid, isHaveRingGirder, isHaveLintelGirder, isHaveTQYX, isHaveTYTG, colFace, isClacDTArea, colDtFace, isHaveYZQ, tWallInterElem,
                                   colMC3DExcludeId, countItem)
                Dim mcdArea As Double = 0
                ' mcdArea is computed only with the wall-ply rule, and it is added back after the
                ' module deductions.
                If isHaveWallPlyRule Then
                    mcdArea = GetTWallMCDSideArea(curSolid, colMCD)
                End If
                Dim mCurSideEmt1, mCurSideEmt2 As GraphicsBlock
                Dim mWallLen1, mWallLen2 As Double
                ' Both strip lengths are measured as on the other path: a PolyLineBlock on a Revit
                ' Wall is replaced first, then CInt rounds the length. With anything other than
                ' two side objects both lengths stay 0.
                If wallSideObjs IsNot Nothing AndAlso wallSideObjs.Count = 2 Then
                    mCurSideEmt1 = CType(wallSideObjs.Item(1), GraphicsBlock)
                    If TypeOf (mCurSideEmt1) Is PolyLineBlock AndAlso TypeOf (curEle) Is Wall Then
                        mCurSideEmt1 = GetIntOutWallObj1(CType(curEle, Wall), mCurSideEmt1)
                    End If
                    mWallLen1 = CInt(mCurSideEmt1.CalcLen())
                    mCurSideEmt2 = CType(wallSideObjs.Item(2), GraphicsBlock)
                    If TypeOf (mCurSideEmt2) Is PolyLineBlock AndAlso TypeOf (curEle) Is Wall Then
                        mCurSideEmt2 = GetIntOutWallObj1(CType(curEle, Wall), mCurSideEmt2)
                    End If
                    mWallLen2 = CInt(mCurSideEmt2.CalcLen())
                End If
                ' arrElevationArea is the number of faces in colDtFace times ply, so 2 faces at
                ' ply 200 give 400. It is added to the side lengths in the result.
                Dim arrElevationArea As Double = colDtFace.Count * ply
                calcResult.formula =
                "(" & CTDbl(mWallLen1 / 1000) & "+" & CTDbl(mWallLen2 / 1000) & "-" & CTDbl(arrElevationArea _
                                              / 1000) & "*2)*" & CTDbl(height / 1000) & "+" &
                CTDbl(mcdArea) & "-" & CTDbl(moduleinfo1.interYZZModule) & "-" & CTDbl(moduleinfo1.interYZLModule) & "-" & CTDbl(moduleinfo1.interYZQModule) _
                & "-" & CTDbl(moduleinfo1.interYZNEQModule) & "-" & CTDbl(moduleinfo1.interYZBModule) & "-" & CTDbl(moduleinfo1.interYZYTBModule) _
                & "-" & CTDbl(moduleinfo1.interYZKTBModule) & "-" & CTDbl(moduleinfo1.interYZLTModule) & "-" & CTDbl(moduleinfo1.interMTJModule) _
                & "-" & CTDbl(moduleinfo1.interDLJCModule) & "-" & CTDbl(moduleinfo1.interZDModule) & "-" & CTDbl(moduleinfo1.interJSJModule) _
                & "-" & CTDbl(moduleinfo1.interJCLModule) & "-" & CTDbl(moduleinfo1.interTXJCModule) & "-" & CTDbl(moduleinfo1.interSBJCModule) _
                & "-" & CTDbl(moduleinfo1.interZMModule) & "-" & CTDbl(moduleinfo1.interPoleModule) & "-" & CTDbl(moduleinfo1.InterRFQPoleModule) _
                & "-" & CTDbl(moduleinfo1.interHJDModule) & "-" & CTDbl(moduleinfo1.interTWallModule) & "-" & CTDbl(moduleinfo1.interGirderModule) _
                & "-" & CTDbl(moduleinfo1.InterRFQGirderModule) & "-" & CTDbl(moduleinfo1.interBoardModule) & "-" & CTDbl(moduleinfo1.interStairsModule) _
                & "-" & CTDbl(moduleinfo1.interStairsLandingModule) & "-" & CTDbl(moduleinfo1.interMCDModule) & "-" & CTDbl(moduleinfo1.interYXModule) _
                & "-" & CTDbl(moduleinfo1.interTYTGModule) & "-" & CTDbl(moduleinfo1.interLJYModule) _
                    & "-" & CTDbl(moduleinfo1.interLBModule)
                ' The result is (side one + side two + arrElevationArea) in mm times the height in
                ' mm divided by 1,000,000, minus the sum of the module values, plus mcdArea. For
                ' example, (4000 + 4000 + 400) × 3000 / 1,000,000 = 25.2 m² before deductions.
                calcResult.result = (mWallLen1 + mWallLen2 + arrElevationArea) * height / 1000 / 1000 - (moduleinfo1.interYZZModule + moduleinfo1.interYZLModule +
                    moduleinfo1.interYZQModule + moduleinfo1.interYZNEQModule + moduleinfo1.interYZBModule + moduleinfo1.interYZYTBModule + moduleinfo1.interYZKTBModule + moduleinfo1.interYZLTModule + moduleinfo1.interZDModule +
                    moduleinfo1.interZMModule + moduleinfo1.interPoleModule + moduleinfo1.InterRFQPoleModule + moduleinfo1.interHJDModule + moduleinfo1.interTWallModule +
                    moduleinfo1.interGirderModule +
                    moduleinfo1.InterRFQGirderModule + moduleinfo1.interBoardModule + moduleinfo1.interStairsModule + moduleinfo1.interStairsLandingModule + moduleinfo1.interMCDModule +
                    moduleinfo1.interYXModule + moduleinfo1.interTYTGModule + moduleinfo1.interLJYModule +
                    moduleinfo1.interMTJModule + moduleinfo1.interDLJCModule + moduleinfo1.interJSJModule + moduleinfo1.interJCLModule +
                    moduleinfo1.interTXJCModule + moduleinfo1.interSBJCModule + moduleinfo1.interLBModule) + mcdArea
            End If
        Else
            '没有带墙跟
            Dim mcdArea As Double = 0
            ' A non-rectangular wall is measured from its faces. mcdArea is added only with the
            ' wall-ply rule, and the module values come from the same GetTQIntersectArea overload
            ' as the intersecting branch.
            If isHaveWallPlyRule Then
                mcdArea = GetTWallMCDSideArea(curSolid, colMCD)
            End If
            Dim moduleinfo1 As TWallModuleInfo
            moduleinfo1 = GetTQIntersectArea(curSolid, isHaveRingGirder, isHaveLintelGirder, isHaveTQYX, isHaveTYTG, colFace, isClacDTArea, colDtFace, isHaveYZQ, tWallInterElem,
                                   colMC3DExcludeId, countItem)
            ' Face areas come in square feet, so multiplying by 0.3048 twice gives m²; 10.7639 ft²
            ' is about 1.0 m². IIf evaluates both of its arguments, so colDtFace is summed even
            ' when isClacDTArea is False and must not be Nothing.
            Dim dtArea As Double = CDbl(IIf(isClacDTArea, colDtFace.Sum(Function(p) p.Area) * 0.3048 * 0.3048, 0))
            ' The opening module value is taken off dtArea here, which is why interMCDModule is
            ' left out of the deduction sum below. When dtArea is not positive, that value is not
            ' deducted anywhere.
            If dtArea > 0 Then
                dtArea -= moduleinfo1.interMCDModule
            Else
                dtArea = 0
            End If
            ' A positive polygonWallArea is counted once for each face of the wall, so 12 becomes
            ' 24. Otherwise the colFace areas, converted from square feet, are used once.
            If polygonWallArea > 0 Then
                calcResult.formula = "(" & CTDbl(polygonWallArea) & ") * 2 + " & CTDbl(dtArea)
                calcResult.result = polygonWallArea * 2 + dtArea
            Else
                Dim areaPoly As Double = colFace.Sum(Function(p) p.Area) * 0.3048 * 0.3048

                calcResult.formula = "(" & CTDbl(areaPoly) & ") + " & CTDbl(dtArea)
                calcResult.result = areaPoly + dtArea
            End If

            ' The remaining module deductions and mcdArea are appended to the formula after the
            ' base area chosen above.
            calcResult.formula &= "+" & CTDbl(mcdArea) & "-" & CTDbl(moduleinfo1.interYZZModule) & "-" & CTDbl(moduleinfo1.interYZLModule) & "-" & CTDbl(moduleinfo1.interYZQModule) _
                                               & "-" & CTDbl(moduleinfo1.interYZNEQModule) & "-" & CTDbl(moduleinfo1.interYZBModule) & "-" & CTDbl(moduleinfo1.interYZYTBModule) _
                                               & "-" & CTDbl(moduleinfo1.interYZKTBModule) & "-" & CTDbl(moduleinfo1.interYZLTModule) & "-" & CTDbl(moduleinfo1.interMTJModule) _
                                               & "-" & CTDbl(moduleinfo1.interDLJCModule) & "-" & CTDbl(moduleinfo1.interZDModule) & "-" & CTDbl(moduleinfo1.interJSJModule) _
                                               & "-" & CTDbl(moduleinfo1.interJCLModule) & "-" & CTDbl(moduleinfo1.interTXJCModule) & "-" & CTDbl(moduleinfo1.interSBJCModule) _
                                                & "-" & CTDbl(moduleinfo1.interZMModule) & "-" & CTDbl(moduleinfo1.interPoleModule) & "-" & CTDbl(moduleinfo1.InterRFQPoleModule) _
                                               & "-" & CTDbl(moduleinfo1.interHJDModule) & "-" & CTDbl(moduleinfo1.interTWallModule) & "-" & CTDbl(moduleinfo1.interGirderModule) _
                                               & "-" & CTDbl(moduleinfo1.InterRFQGirderModule) & "-" & CTDbl(moduleinfo1.interBoardModule) & "-" & CTDbl(moduleinfo1.interStairsModule) _
                                               & "-" & CTDbl(moduleinfo1.interStairsLandingModule) & "-" & CTDbl(moduleinfo1.interYXModule) _
                                               & "-" & CTDbl(moduleinfo1.interTYTGModule) _
                                               & "-" & CTDbl(moduleinfo1.interLJYModule) & "-" & CTDbl(moduleinfo1.interLBModule)
            ' The same module values are subtracted from the result and mcdArea is added.
            ' interMCDModule is not in this sum because it was already applied to dtArea.
            calcResult.result -= (moduleinfo1.interYZZModule + moduleinfo1.interYZLModule + moduleinfo1.interYZQModule + moduleinfo1.interYZNEQModule +
                                  moduleinfo1.interYZBModule + moduleinfo1.interYZYTBModule + moduleinfo1.interYZKTBModule + moduleinfo1.interYZLTModule + moduleinfo1.interZDModule +
                                  moduleinfo1.interZMModule + moduleinfo1.interPoleModule + moduleinfo1.InterRFQPoleModule + moduleinfo1.interHJDModule + moduleinfo1.interTWallModule +
                                  moduleinfo1.interGirderModule +
                                  moduleinfo1.InterRFQGirderModule + moduleinfo1.interBoardModule + moduleinfo1.interStairsLandingModule + moduleinfo1.interStairsModule +
                moduleinfo1.interYXModule +
                                  moduleinfo1.interTYTGModule +
                                  moduleinfo1.interLBModule + moduleinfo1.interLJYModule + moduleinfo1.interMTJModule + moduleinfo1.interDLJCModule + moduleinfo1.interJSJModule + moduleinfo1.interJCLModule +
                                  moduleinfo1.interTXJCModule +
                                  moduleinfo1.interSBJCModule) + mcdArea

        End If
        ' Every branch reaches this call with calcResult filled in, so GetDedectionsCheckContent
        ' receives the final formula and result together with the exclusion set built above.
        GetDedectionsCheckContent(colFace, colMC3DExcludeId, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
