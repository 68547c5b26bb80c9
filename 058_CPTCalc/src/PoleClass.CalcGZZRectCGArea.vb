' Works out an area quantity for a rectangular pole element in a Revit model and writes the
' formula text, numeric result, remark and characteristic into a shared CalcResult. A rule list
' picks which neighbouring element collections are gathered into a PoleAreaInterElem. Some of
' these, when non-empty, set hasInter. That flag, or isGenericModel, sends the work to a
' solid-geometry measurement; otherwise overlap areas come from wall, girder/board and second wall
' passes that share one overlap list. One area-method mode hands everything to CalcKJZSplitCGArea
' and returns. Every other path ends with GetDedectionsCheckContent reading the deductions
' gathered along the way.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

Imports CptLib
Imports CptLib.CalcMethod
Imports CptLib.CalcResult
Imports CptLib.OverObjClass
Imports ElevationLib.MemoryProperDataClass

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Nothing is computed unless zcHeight exceeds PubModule.CGCondition, so this does not touch
    ''' calcResult for lower poles. xVal and yVal are the two side lengths, taken in millimetres
    ''' given the /1000 in the formula text. Geometry work runs on the class-level curEle, while
    ''' elem is passed on only in the split path.
    ''' </summary>
    Private Sub CalcGZZRectCGArea(elem As Element, ByVal cursolid As Autodesk.Revit.DB.Solid, curFaceArr As Autodesk.Revit.DB.FaceArray, ByVal xVal As Double, ByVal yVal As Double,
                       ByVal zcHeight As Double, ByVal zcUpHeight As Double,
                       ByVal arrRule As ArrayList,
                       ByVal CGAreaMethod As CalcMethod, ByVal CGAddFloorMethod As CalcMethod, ByVal CGSplitMethod As CalcMethod,
                       ByVal mbGirderCondition As Double, colLJYParam As Collection,
                       ByRef calcResult As CalcResult, ByVal countItem As String, ByVal characteristic As String)
        ' Only the categories switched on by arrRule are filled in below; the rest are left as
        ' this new instance holds them.
        Dim interElem As New PoleAreaInterElem
        Dim hasInter As Boolean = False
        Dim colWall As Collection = Nothing
        Dim colGirderJCL As Collection = Nothing
        Dim listOverObj As List(Of OverObjClass) = Nothing
        ' Deduction records gathered by the measuring calls, later handed to
        ' GetDedectionsCheckContent.
        Dim colDeductions As New Collection
        Dim otherLength As Double = 0
        Dim otherCount As Integer = 0
        Dim hasMCD As Boolean = False
        Dim cgDeduct As Double
        Dim isCG As Boolean

        ' With this method mode there is no height deduction and the overlap passes get isCG =
        ' False. Otherwise PubModule.CGCondition is subtracted from the height span in both result
        ' formulas.
        If CGAreaMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7304) Then
            cgDeduct = 0
            isCG = False
        Else
            cgDeduct = PubModule.CGCondition
            isCG = True
        End If

        ' An empty or missing rule list leaves every category unset and hasInter False, so the
        ' overlay branch runs with nothing to deduct.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            ' Walls, girders, board, stairs landing, MCD and most of the YZ categories take the
            ' whole class-level collection. The categories that use FilterIntersectElement are
            ' narrowed to elements touching curEle first.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4660)) Then
                interElem.colInterTWall = colTwall
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4710)) Then
                interElem.colinterQwall = colQwall
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4702)) Then
                interElem.colInterGirder = colGirder
                interElem.listInterRFQGirder = colRFQGirder
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7518)) Then
                ' Only a non-empty filtered result sets hasInter. An enabled rule whose elements
                ' miss this pole leaves the cheaper overlay branch selected.
                interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If interElem.colInterMTJ IsNot Nothing AndAlso interElem.colInterMTJ.Count > 0 Then
                    hasInter = True
                End If
            End If
            ' Either of two rule keys enables this category; the TXJC check below works the same
            ' way.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7532)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7556)) Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If interElem.colInterDLJC IsNot Nothing AndAlso interElem.colInterDLJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10946)) Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, colSbjc, True)
                If interElem.colInterSBJC IsNot Nothing AndAlso interElem.colInterSBJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7614)) Then
                interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If interElem.colInterJCL IsNot Nothing AndAlso interElem.colInterJCL.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7480)) OrElse arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7504)) Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, colTxjc, True)
                If interElem.colInterTXJC IsNot Nothing AndAlso interElem.colInterTXJC.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7636)) Then
                interElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If interElem.colInterZD IsNot Nothing AndAlso interElem.colInterZD.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10960)) Then
                interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If interElem.colInterZM IsNot Nothing AndAlso interElem.colInterZM.Count > 0 Then
                    hasInter = True
                End If
            End If
            ' This must run after both the girder and JCL checks have filled their collections.
            ' The merged colGirderJCL is what the split path and the girder/board pass use, not
            ' the separate collections.
            AddTwoCollection(interElem.colInterGirder, interElem.colInterJCL, colGirderJCL)
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
                interElem.colInterBoard = colFloor
            End If
            AddTwoCollection(interElem.colInterTWall, interElem.colinterQwall, colWall)
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(12894)) Then
                interElem.colInterStairsLanding = colStairsLanding
            End If
            ' hasMCD follows the rule alone, even if colMCD is empty. It decides whether the
            ' geometric branch adds an MCD side area back.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5282)) Then
                hasMCD = True
                interElem.colInterMCD = colMCD
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11030)) Then
                interElem.colInterYZZ = colYZZ
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11042)) Then
                interElem.colInterYZL = colYZL
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11054)) Then
                ' The YZQ and YZNEQ rules both target interElem.colInterYZQ.
                CopyCollection(colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11066)) Then
                CopyCollection(colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11082)) Then
                interElem.colInterYZB = colYZB
            End If
            ' Unlike YZZ, YZL, YZQ and YZB, these three YZ categories set hasInter whenever their
            ' collection is non-empty, forcing the geometric branch.
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11094)) Then
                interElem.colInterYZYTB = colYZYTB
                If interElem.colInterYZYTB IsNot Nothing AndAlso interElem.colInterYZYTB.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11110)) Then
                interElem.colInterYZKTB = colYZKTB
                If interElem.colInterYZKTB IsNot Nothing AndAlso interElem.colInterYZKTB.Count > 0 Then
                    hasInter = True
                End If
            End If
            If arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11126)) Then
                interElem.colInterYZLT = colYZLT
                If interElem.colInterYZLT IsNot Nothing AndAlso interElem.colInterYZLT.Count > 0 Then
                    hasInter = True
                End If
            End If
        End If

        ' Computed for every pole but used only in the overlay branch's result and formula.
        Dim coverArea As Double = CalcCoverLB(curEle, True)

        If zcHeight > PubModule.CGCondition AndAlso CGAreaMethod.mode <> btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11608) Then
            Dim floorCount As Integer
            ' The remark built here, and the one from GetAddfloor, is wiped again if the result
            ' ends up non-positive.
            If isPoleAmountByHeight Then
                calcResult.remark &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11614) & CTDbl(zcHeight) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11628)
            End If
            ' floorCount stays 0 unless GetAddfloor sets it through its ByRef argument, which
            ' happens only when PubModule.ZJCCondition > 0.
            floorCount = 0
            If PubModule.ZJCCondition > 0 Then
                ' CInt rounds to the nearest integer, with halves going to even, before
                ' GetAddfloor sees the heights. The characteristic is rebuilt from the incoming
                ' characteristic plus floorCount.
                calcResult.remark &= GetAddfloor(CInt(zcHeight), CInt(PubModule.CGCondition), PubModule.ZJCCondition, CGAddFloorMethod.mode, floorCount) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4626)
                calcResult.characteristic = characteristic & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11392) & CStr(floorCount) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4646)
            End If

            If CGAreaMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15552) Then
                ' The early Return also skips the floor multiplication, the non-positive clean-up
                ' and GetDedectionsCheckContent at the end of this method.
                CalcKJZSplitCGArea(elem, cursolid, zcHeight, zcUpHeight, hasInter, interElem, CGAddFloorMethod, CGSplitMethod, calcResult, countItem, characteristic, listOverObj, mbGirderCondition, Nothing, colGirderJCL)
                Return
            End If

            ' The geometric branch measures overlaps on the actual solid. The else branch
            ' estimates them from element outlines.
            If hasInter OrElse isGenericModel Then
                Dim cutSolid As Autodesk.Revit.DB.Solid = cursolid
                Dim cutFaceArr As Autodesk.Revit.DB.FaceArray = curFaceArr
                If CGAreaMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                    ' Revit works in feet internally, so the millimetre cut height is divided by
                    ' 304.8. CutWithHalfSpace keeps the part on the side the +Z normal points to,
                    ' which is the part above zcDownHeight + CGCondition. For example, 1000 + 3600
                    ' = 4600 mm gives a plane at about 15.09 ft.
                    Dim cutPlane As Autodesk.Revit.DB.Plane = RevitLib.RevitVersionClass.NewPlane(New XYZ(0, 0, 1), New XYZ(0, 0, (zcDownHeight + PubModule.CGCondition) / 304.8))
                    cutSolid = BooleanOperationsUtils.CutWithHalfSpace(cursolid, cutPlane)
                    ' The face array is rebuilt from the cut solid so that face-based measuring
                    ' matches the trimmed geometry.
                    cutFaceArr = GetPoleMoudle(cutSolid)
                End If
                ' Returns one overlap figure per category and adds deduction records to
                ' colDeductions.
                Dim moduleInfo As PoleModuleInfo = GetPoleSubArea(cutSolid, cutFaceArr, False, interElem, colDeductions, countItem)
                Dim mcdSideArea As Double = 0
                If hasMCD Then
                    ' Measured on the same possibly-cut solid, and added back to the result rather
                    ' than subtracted.
                    mcdSideArea = GetMCDSideArea(cutSolid, colMCD)
                End If
                ' The formula text lists each term in the same order as the result expression
                ' below, with lengths shown in metres.
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28356) & CTDbl(xVal / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13634) & CTDbl(yVal / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28512) & CTDbl(otherLength / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6730) & CStr(otherCount) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4810) & CTDbl((upheight - zcDownHeight) / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) & CTDbl(PubModule.CGCondition / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27744) & CTDbl(moduleInfo.InterYZZModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11186) & CTDbl(moduleInfo.InterYZLModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11202) & CTDbl(moduleInfo.InterYZQModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11218) & CTDbl(moduleInfo.InterYZNEQModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11256) & CTDbl(moduleInfo.InterYZBModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11272) & CTDbl(moduleInfo.InterYZYTBModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11292) & CTDbl(moduleInfo.InterYZKTBModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11312) & CTDbl(moduleInfo.InterYZLTModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7728) & CTDbl(moduleInfo.InterZDModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11344) & CTDbl(moduleInfo.InterZMModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7710) & CTDbl(moduleInfo.InterDLJCModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7692) & CTDbl(moduleInfo.InterMTJModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7786) & CTDbl(moduleInfo.InterTXJCModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11238) & CTDbl(moduleInfo.InterSBJCModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7742) & CTDbl(moduleInfo.InterPoleModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5534) & CTDbl(moduleInfo.InterTWallModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7834) & CTDbl(moduleInfo.InterGirderModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) & CTDbl(moduleInfo.InterRFQGirderModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7770) & CTDbl(moduleInfo.InterJCLModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7860) & CTDbl(moduleInfo.InterBoardModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13718) & CTDbl(moduleInfo.InterStairsLandingModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13524) & CTDbl(moduleInfo.InterMCDModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11486) & CTDbl(moduleInfo.InterLJYModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15920) & CTDbl(moduleInfo.InterQWallModule) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28538) & CTDbl(mcdSideArea)
                ' Perimeter times height is scaled from mm² to m², and then the module overlaps
                ' are subtracted unscaled. Example: xVal 600, yVal 400, otherLength 0, a span of
                ' 3000 and cgDeduct 0 give 2000 × 3000 / 1e6 = 6.0, minus the overlap sum, plus
                ' mcdSideArea.
                calcResult.result = ((xVal + yVal) * 2 + otherLength * otherCount) * (upheight - zcDownHeight - cgDeduct) / 1000 / 1000 -
                    (moduleInfo.InterYZZModule + moduleInfo.InterYZLModule + moduleInfo.InterYZQModule + moduleInfo.InterYZNEQModule +
                     moduleInfo.InterYZBModule + moduleInfo.InterYZYTBModule + moduleInfo.InterYZKTBModule + moduleInfo.InterZDModule +
                     moduleInfo.InterZMModule + moduleInfo.InterPoleModule + moduleInfo.InterTWallModule + moduleInfo.InterGirderModule +
                     moduleInfo.InterJCLModule + moduleInfo.InterBoardModule + moduleInfo.InterStairsLandingModule + moduleInfo.InterMCDModule +
                     moduleInfo.InterLJYModule + moduleInfo.InterQWallModule + moduleInfo.InterDLJCModule + moduleInfo.InterMTJModule +
                     moduleInfo.InterTXJCModule + moduleInfo.InterSBJCModule + moduleInfo.InterRFQGirderModule + moduleInfo.InterYZLTModule) + mcdSideArea
            Else
                ' These accumulators are filled through ByRef arguments of the pass calls below
                ' and are all in mm².
                Dim yzzArea As Double = 0
                Dim yzlArea As Double = 0
                Dim yzqArea As Double = 0
                Dim yzbArea As Double = 0
                Dim yzqExtraArea As Double = 0
                Dim otherArea As Double = 0
                Dim addBackArea As Double = 0
                ' This first wall pass covers YZZ, YZL, TWall, YZQ and YZB and returns the TWall
                ' overlap. The other category areas, the add-back and otherArea come back through
                ' the ByRef slots.
                Dim twallArea As Double = GetPoleModuleOverWallArea(curEle, interElem.colInterYZZ, interElem.colInterYZL, interElem.colInterTWall, Nothing, Nothing, False, True, Nothing, isCG, PubModule.CGCondition, listOverObj, yzzArea, yzlArea, addBackArea, colDeductions, yzqArea, interElem.colInterYZQ, yzqExtraArea, interElem.colInterYZB, yzbArea, otherArea)
                Dim listOverAll As New List(Of OverObjClass)
                ' listOverAll carries the overlaps recorded so far into the girder/board pass and
                ' the second wall pass.
                If listOverObj IsNot Nothing AndAlso listOverObj.Count > 0 Then
                    listOverAll.AddRange(listOverObj)
                End If
                Dim girderArea As Double = 0
                Dim boardArea As Double = 0
                Dim stairsArea As Double = 0
                Dim jclArea As Double = 0
                Dim rfqGirderArea As Double = 0
                ' The girder/board pass works on the merged colGirderJCL and fills the board,
                ' girder, RFQ girder, stairs and JCL areas.
                GetPoleModuleOverGirderAndBoardArea(curEle, 0, interElem.colInterBoard, colGirderJCL, interElem.listInterRFQGirder, interElem.colInterStairsLanding, True, True, isCG, PubModule.CGCondition, listOverObj, Nothing, listOverAll, boardArea, girderArea, rfqGirderArea, stairsArea, jclArea, 0, colDeductions)
                ' The second wall pass covers QWall and MCD. It gets the same addBackArea and
                ' otherArea variables as the first pass.
                Dim qwallArea As Double = GetPoleModuleOverWallArea(curEle, Nothing, Nothing, interElem.colinterQwall, Nothing, interElem.colInterMCD, True, True, listOverAll, isCG, PubModule.CGCondition, Nothing, 0, 0, addBackArea, colDeductions, 0, Nothing, 0, Nothing, 0, otherArea)
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28356) & CTDbl(xVal / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13634) & CTDbl(yVal / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28512) & CTDbl(otherLength / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6730) & CStr(otherCount) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4810) & CTDbl((upheight - zcDownHeight) / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4064) & CTDbl(PubModule.CGCondition / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23252) & CTDbl(yzzArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23168) & CTDbl(yzlArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23188) & CTDbl(yzqArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23208) & CTDbl(yzbArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23232) & CTDbl(yzqExtraArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28438) & CTDbl(coverArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4870) & CTDbl(twallArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28456) & CTDbl(qwallArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(5000) & CTDbl(girderArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27762) & CTDbl(rfqGirderArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13736) & CTDbl(jclArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4964) & CTDbl(boardArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13756) & CTDbl(stairsArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4980) & CTDbl(otherArea / 1000 / 1000) &
                    btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28420) & CTDbl(addBackArea / 1000 / 1000)
                ' Everything stays in mm² until the final division. Example: 600 × 400 mm sides
                ' with a 3000 mm span give 6,000,000 mm². If 500,000 mm² of overlaps are
                ' subtracted and nothing is added back, the result is 5.5 m².
                calcResult.result = (((xVal + yVal) * 2 + otherLength * otherCount) * (upheight - zcDownHeight - cgDeduct) - yzzArea - yzlArea - yzqArea - yzbArea - yzqExtraArea - coverArea - twallArea - qwallArea - girderArea - jclArea - boardArea - stairsArea + addBackArea - rfqGirderArea - otherArea) / 1000 / 1000
            End If

            ' In this split mode the area counts once per added floor. If floorCount stayed 0, the
            ' result becomes 0 and is then cleared by the check below.
            If CGSplitMethod.mode = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(7274) Then
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8052) & calcResult.formula & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(11406) & CStr(floorCount)
                calcResult.result *= floorCount
            End If

            ' A non-positive outcome, such as deductions exceeding the gross area, clears formula,
            ' result and remark. The characteristic set earlier is kept.
            If calcResult.result <= 0 Then
                calcResult.formula = ""
                calcResult.result = 0
                calcResult.remark = ""
            End If
        End If

        ' Reached for every pole except the split path, even when no area was computed. It is
        ' given the original curFaceArr, not any cut face array.
        GetDedectionsCheckContent(curFaceArr, colDeductions, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


End Class
