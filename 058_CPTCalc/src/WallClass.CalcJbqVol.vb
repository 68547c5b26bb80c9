' Computes the net volume of one wall for a quantity takeoff and writes a readable formula string
' and a numeric result into calcResult. The rule list decides which neighbouring element
' collections are loaded into a WallInterElem. These come from class-level collections and from
' the girder, floor and other collections passed in, and a deduction whose rule is absent stays
' Nothing. A rectangular wall with no column-cap intersection is measured as length minus
' deductions, times height minus girder height, times thickness, less volumes that are computed
' separately. Other rectangular walls and non-rectangular walls subtract solid-intersection
' volumes instead. Every helper receives the same tmpColl, which is finally handed to
' GetDedectionsCheckContent.
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports System.Xaml
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports CADLib
Imports CptLib
Imports CptLib.MathClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase
    '--0515

    Private Sub CalcJbqVol(curSolid As Solid, ByVal wallLen As Double, ByVal zPly As Double, ByVal arrRule As ArrayList, colGirder1 As Collection, colGirder2 As Collection, colFloor1 As Collection, colFloor2 As Collection, colCT1 As Collection, colCT2 As Collection, ByRef calcResult As CptLib.CalcResult, countItem As String)
        ' Gathers the element collections to deduct; each member stays unset unless its rule is
        ' present, so the intersection helpers only see the deductions the rule list asks for.
        Dim curInterElem As New WallInterElem
        ' Passed to every helper below and then to GetDedectionsCheckContent, so it carries
        ' records from the whole calculation of this wall.
        Dim tmpColl As New Collection
        ' Set only when column-cap elements actually intersect the wall; it switches the
        ' rectangular-wall path from the length-based formula to solid intersection.
        Dim isContainTZ As Boolean = False
        Dim colKzAndQz As Collection = Nothing
        Dim colKqAndQq As Collection = Nothing
        Dim colPoleKAndQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colTwallAndQwall As Collection = Nothing
        Dim colJbqAndQwall As Collection = Nothing
        Dim colLQSub As Collection = Nothing
        Dim colFL1 As Collection = Nothing
        Dim colGL1 As Collection = Nothing
        Dim colCT As Collection = Nothing
        Dim colTQ As Collection = Nothing
        Dim colTQL As Collection = Nothing
        Dim colInterGirder1 As Collection = Nothing
        Dim colInterGirder2 As Collection = Nothing
        Dim colInterFloor1 As Collection = Nothing
        Dim colInterFloor2 As Collection = Nothing
        Dim isSubQFGCt As Boolean = False
        ' Subtracted from the wall height in the length-based result, in the same units as height.
        Dim girderHeight As Double = 0
        ' Text placed in the formula right after the wall height; it is passed to
        ' GetWallOverGirderBoardPlyByEntity.
        Dim jbqBanHeight As String = ""
        Dim stairsLandingVol As Double = 0
        Dim colWallOver As Collection = Nothing
        Dim isPrevCheck As Boolean = False

        ' With a Nothing or empty rule list every deduction collection stays unset, so only the
        ' bare wall body with no requested deductions is measured.
        If Not (arrRule Is Nothing) AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣除柱帽体积") Then
                ' ArrayList.Contains compares whole entries, so each rule string must match an
                ' entry exactly; the column-cap set is the only one filtered against curEle here.
                curInterElem.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not (curInterElem.colInterZD Is Nothing) AndAlso curInterElem.colInterZD.Count > 0 Then
                    isContainTZ = True
                End If
            End If
            '柱体积需计算
            If arrRule.Contains("扣除框体积") Then
                colKzAndQz = colKPole
            End If
            If arrRule.Contains("扣除圈梁体积") Then
                colKqAndQq = colQPole
            End If
            If arrRule.Contains("扣除构造柱体积") Then
                colPoleG = colGPole
            End If

            ' Two chained merges build colInterPole from up to three pole sets, each supplied only
            ' when its own rule is present.
            AddTwoCollection(colKzAndQz, colKqAndQq, colPoleKAndQ)
            AddTwoCollection(colPoleKAndQ, colPoleG, curInterElem.colInterPole)

            If arrRule.Contains("扣除填充墙体积") Then
                curInterElem.colInterTWall = colTwall
            End If
            If arrRule.Contains("扣除女儿墙体积") Then
                curInterElem.colInterQWall = colQwall
            End If
            If arrRule.Contains("扣除加板墙体积") Then
                curInterElem.colInterJBQ = colJBQ
            End If
            ' colJbqAndQwall built here feeds the second CalcSubLen call in the length-based path.
            AddTwoCollection(curInterElem.colInterTWall, curInterElem.colInterQWall, colTwallAndQwall)
            AddTwoCollection(curInterElem.colInterJBQ, curInterElem.colInterQWall, colJbqAndQwall)
            ' colTwallAndQwall is passed again as the output here after the previous merge used
            ' it.
            AddTwoCollection(curInterElem.colInterJBQ, Nothing, colTwallAndQwall)

            If arrRule.Contains("扣除梁体积") Then
                ' The girder rule loads both the class-level girder sets and the first and second
                ' girder collections passed in; the length-based path works with colInterGirder1
                ' and colInterGirder2.
                curInterElem.colInterGirder = colGirder
                curInterElem.listInterRFQGirder = colRFQGirder
                colInterGirder1 = colGirder1
                colInterGirder2 = colGirder2
            End If
            If arrRule.Contains("扣除板体积") Then
                curInterElem.colInterBoard = colFloor
                colInterFloor1 = colFloor1
                colInterFloor2 = colFloor2
            End If
            If arrRule.Contains("计算板圈梁构造柱拉通") Then
                isSubQFGCt = True
            End If

            If arrRule.Contains("扣除構造柱體穿砸頭併入過梁") Then
                colLQSub = colQL
            End If

            If arrRule.Contains("扣除砌体box") Then
                colFL1 = colFL
            End If
            ' colInterQFGC is built in three merge steps from up to four sources (colQL, colFL,
            ' colGL and colCT2), each present only when its rule is.
            AddTwoCollection(colLQSub, colFL1, colTQ)

            If arrRule.Contains("扣除砌体样板") Then
                colGL1 = colGL
            End If
            AddTwoCollection(colTQ, colGL1, colTQL)
            If arrRule.Contains("扣除回帖样板") Then
                colCT = colCT2
            End If
            AddTwoCollection(colTQL, colCT, curInterElem.colInterQFGC)

            If arrRule.Contains("扣除过滤层ZDLP体积") Then
                curInterElem.colInterMCD = colMCD
            End If

            '--0719
            If arrRule.Contains("扣除停车场坡道体积") Then
                curInterElem.colInterStairsLanding = colStairsLanding
            End If

            If arrRule.Contains("扣除砌体楼梯间体积") Then
                curInterElem.colInterLJY = colLJY
            End If
        End If
        ' isRectWall is a class member; it chooses between the measured-box paths and the
        ' solid-volume path below.
        If isRectWall Then
            '非建筑墙处理
            If Not isContainTZ Then
                '构造柱需扣除在梁上的长度
                Dim tmpColl2 As Collection = Nothing
                Dim subZZmyc As Double = 0
                Dim colElemGraph As CadLib.GraphicsBlock() = Nothing
                Dim colGirderInter As Collection = Nothing
                Dim tmpColl4 As Collection = Nothing
                ' CalcPoleLen returns the pole length removed from the wall length; subZZmyc,
                ' colElemGraph, tmpColl2, colGirderInter and tmpColl4 are passed here and then
                ' reused by later steps.
                Dim zZmyc As Double = CalcPoleLen(curInterElem.colInterPole, CurGraphy, zPly, False, colElemGraph, subZZmyc, tmpColl2, colGirderInter, tmpColl4, tmpColl)
                '--层高中需扣除掉梁上构造柱跨墙贯穿柱的体积
                subZZmyc += CalcGZZMYCVol(curSolid, colGirderInter, False, colInterFloor1, colInterGirder1, curInterElem.colInterMCD, tmpColl)
                Dim subTwallVol As Double = 0
                Dim subTwallGraph As CadLib.GraphicsBlock() = Nothing
                ' Returns the infill-wall length taken off the wall length, while subTwallVol
                ' collects infill volume subtracted separately.
                Dim subTwallLen As Double = CalcSubLen(curInterElem.colInterTWall, CurGraphy, False, colElemGraph, tmpColl2, subTwallGraph, subTwallVol, tmpColl)
                If Not subTwallGraph Is Nothing Then
                    ' Appends each infill graphic to colElemGraph, creating a one-slot array the
                    ' first time and growing by one slot otherwise, so later calls see pole and
                    ' infill graphics together.
                    For Each graph In subTwallGraph
                        If colElemGraph Is Nothing Then
                            ReDim colElemGraph(0)
                        Else
                            ReDim Preserve colElemGraph(colElemGraph.Length)
                        End If
                        colElemGraph(colElemGraph.Length - 1) = graph
                    Next
                End If
                '--底部构件扣除梁，板
                girderHeight = GetWallOverGirderBoardPlyByEntity(curEle, isSubQFGCt, False, 1, isPrevCheck, colInterGirder1, colInterFloor1, tmpColl2, colWallOver, tmpColl, jbqBanHeight)
                '--0719
                Dim stairsLandingSubVol As Double = 0
                ' Both the returned volume and stairsLandingSubVol are subtracted from the result
                ' and printed separately.
                stairsLandingVol = GetWallOverStairsLanding(curEle, False, curInterElem.colInterStairsLanding, curInterElem.colInterMCD, tmpColl4, tmpColl2, colWallOver, stairsLandingSubVol, tmpColl)
                Dim jbqTotalVol As Double = 0
                Dim tqVol1 As Double = 0
                Dim tqVol2 As Double = 0
                Dim tqVol3 As Double = 0
                Dim tqVol4 As Double = 0
                '--扣除构件-门、窗洞和框型构件与牆的交集
                GetQQIntersectVolume(curSolid, curInterElem.colInterPole, curInterElem.colInterTWall, colInterGirder1, colInterFloor1, colInterGirder2, colInterFloor2, curInterElem.colInterLJY, curInterElem.colInterBJY, colCT, jbqTotalVol, tqVol1, tqVol2, tqVol3, tqVol4, tmpColl, countItem)
                Dim colLeft As New List(Of QFGParam)
                Dim colRight As New List(Of QFGParam)
                Dim colLeftLtj As New List(Of QFGParam)
                Dim colRightLtj As New List(Of QFGParam)
                Dim isAdd As Boolean = True
                ' Sorts the QFGC elements into four lists; isAdd, which starts True and is passed
                ' here, later decides whether those lists or a plain intersection volume are
                ' deducted.
                CalcSubLTJ1(True, zPly, curInterElem.colInterQFGC, curInterElem.colInterMCD, colInterGirder1, tmpColl4, colLeft, colRight, colLeftLtj, colRightLtj, tmpColl2, isAdd, tmpColl, False)
                ' A second CalcSubLen adds the length from colJbqAndQwall to subTwallLen, passing
                ' Nothing for graphics and the same subTwallVol.
                subTwallLen = subTwallLen + CalcSubLen(colJbqAndQwall, CurGraphy, False, colElemGraph, tmpColl2, Nothing, subTwallVol, tmpColl)
                Dim subQFGCVolLeft As Double = 0
                Dim subQFGCVolRight As Double = 0
                Dim subQFGCVolLeftLtj As Double = 0
                Dim subQFGCVolRightLtj As Double = 0
                ' Each call returns formula text for one list, and the volume it reports is
                ' subtracted when isAdd holds.
                Dim tzLeftFormula As String = ReturnSubQFGCtFormula(colLeft, subQFGCVolLeft)
                Dim tzRightFormula As String = ReturnSubQFGCtFormula(colRight, subQFGCVolRight)
                Dim tzLeftLtjFormula As String = ReturnSubQFGCtFormula(colLeftLtj, subQFGCVolLeftLtj)
                Dim tzRightLtjFormula As String = ReturnSubQFGCtFormula(colRightLtj, subQFGCVolRightLtj)
                '--计算墙门洞面积
                Dim doorWidthFormula As String = ""
                Dim doorHeightFormula As String = ""
                Dim doorThicknessFormula As String = ""
                Dim holeFormula As String = ""
                Dim doorHoleFormula As String = ""
                Dim doorBanKou As Double
                '--初始化门洞参数值
                Dim doorWidthAry() As Double = Nothing
                Dim doorHeightAry() As Double = Nothing
                Dim windowWidthAry() As Double = Nothing
                Dim windowHeightAry() As Double = Nothing
                Dim holeWidthAry() As Double = Nothing
                Dim holeHeightAry() As Double = Nothing
                Dim doorThicknessAry() As Double = Nothing
                Dim windowThicknessAry() As Double = Nothing
                Dim holeBanKouAry() As Double = Nothing
                Dim dmHoleWHAry() As Double = Nothing
                Dim dmHoleZHAry() As Double = Nothing
                Dim dmHoleTHAry() As Double = Nothing
                Dim notJbqBanHeight As Double = 0
                Dim notJbqHoleVol As Double = 0
                ' Fills the door, window and hole arrays; doorBanKou starts at zero and is the
                ' opening area removed from the wall face before multiplying by thickness.
                CalcDoorWidthHeight(curInterElem.colInterMCD, curEle, doorWidthAry, doorHeightAry, windowWidthAry, windowHeightAry, holeWidthAry, holeHeightAry, doorBanKou, doorHoleFormula, doorThicknessAry, windowThicknessAry, holeBanKouAry, tmpColl, dmHoleWHAry, dmHoleZHAry, dmHoleTHAry, notJbqBanHeight, notJbqHoleVol, doorThicknessFormula)
                ' A door formula is built when widths or thicknesses exist, and the final
                ' character of the returned text is dropped before it goes into the wall formula.
                If Not doorWidthAry Is Nothing OrElse Not doorThicknessAry Is Nothing Then
                    doorWidthFormula = ReturnDoorWindowFormula(doorWidthAry, doorHeightAry, doorThicknessAry)
                    doorWidthFormula = doorWidthFormula.Substring(0, doorWidthFormula.Length - 1)
                Else
                    doorWidthFormula = ""
                End If
                If Not windowWidthAry Is Nothing OrElse Not windowThicknessAry Is Nothing Then
                    doorHeightFormula = ReturnDoorWindowFormula(windowWidthAry, windowHeightAry, windowThicknessAry)
                    doorHeightFormula = doorHeightFormula.Substring(0, doorHeightFormula.Length - 1)
                Else
                    doorHeightFormula = ""
                End If
                ' Hole areas count toward doorBanKou only above 300000: a 600 by 600 hole gives
                ' 360000 and is deducted, a 500 by 500 hole gives 250000 and is not. holeHeightAry
                ' is read with holeWidthAry's indexes, so both need the same length.
                If Not holeWidthAry Is Nothing OrElse Not holeBanKouAry Is Nothing Then
                    If Not holeWidthAry Is Nothing Then
                        For indexFormula = 0 To holeWidthAry.Length - 1
                            If holeWidthAry(indexFormula) * holeHeightAry(indexFormula) > 300000 Then
                                doorBanKou += holeWidthAry(indexFormula) * holeHeightAry(indexFormula)
                            End If
                        Next
                    End If
                    If Not holeBanKouAry Is Nothing Then
                        For indexW = 0 To holeBanKouAry.Length - 1
                            ' holeBanKouAry already holds areas, checked against the same
                            ' threshold.
                            If holeBanKouAry(indexW) > 300000 Then
                                doorBanKou += holeBanKouAry(indexW)
                            End If
                        Next
                    End If
                    ' The same threshold is passed when building the hole text so the formula
                    ' lists the same holes the result deducts.
                    holeFormula = ReturnHoleFormula(holeWidthAry, holeHeightAry, holeBanKouAry, 300000)
                    ' Trims only non-empty text.
                    If Not holeFormula Is Nothing AndAlso holeFormula.Length > 0 Then
                        holeFormula = holeFormula.Substring(0, holeFormula.Length - 1)
                    End If
                Else
                    holeFormula = ""
                End If
                ' This path clears calcResult first; the column-cap path below appends to whatever
                ' it already holds.
                calcResult.formula = ""
                calcResult.result = 0
                ' Lengths are divided by 1000 and volumes by 1000 three times for display, so the
                ' text shows metres and cubic metres from millimetre values.
                calcResult.formula += "（" & CTDbl(wallLen / 1000) & "墙长-" & CTDbl(zZmyc / 1000) & _
                    "砼构造柱-" & CTDbl(subTwallLen / 1000) & "填充墙长" & _
                    ")*(" & CTDbl(height / 1000) & jbqBanHeight & _
                    "墙高-" & doorWidthFormula & "砌体洞面积)*" & doorHoleFormula & holeFormula & doorThicknessFormula & doorHeightFormula & ")*(" & _
                    CTDbl(zPly / 1000) & "墙厚)-" & CTDbl(subZZmyc / 1000 / 1000 / 1000) & _
                    "构造柱体积-" & CTDbl(stairsLandingSubVol / 1000 / 1000 / 1000) & "停车场坡道体积-" & CTDbl(subTwallVol / 1000 / 1000 / 1000) & "砼填充墙体积-" & CTDbl(jbqTotalVol / 1000 / 1000 / 1000) & "砼加板墙体积-" & CTDbl(tqVol1 / 1000 / 1000 / 1000) & _
                    "砼圈梁体积-" & CTDbl(tqVol2 / 1000 / 1000 / 1000) & "砼过梁体积-" & CTDbl(tqVol3 / 1000 / 1000 / 1000) & "-" & CTDbl(tqVol4 / 1000 / 1000 / 1000) & "砌体-" & CTDbl(stairsLandingVol / 1000 / 1000 / 1000)

                ' CLng rounds the net length and net height to whole numbers before multiplying.
                ' For example, wallLen 6000, zZmyc 400 and subTwallLen 0 give 5600; height 3000
                ' and girderHeight 500 give 2500. That is 14,000,000, and with no openings times
                ' zPly 200 and divided by 1,000,000,000 it gives 2.8 before the other volumes are
                ' subtracted.
                calcResult.result += ((CLng(wallLen - zZmyc - subTwallLen) * CLng(height - girderHeight)) - doorBanKou) * zPly / 1000 / 1000 / 1000 - _
                    subZZmyc / 1000 / 1000 / 1000 - _
                    stairsLandingSubVol / 1000 / 1000 / 1000 - _
                    subTwallVol / 1000 / 1000 / 1000 - _
                    jbqTotalVol / 1000 / 1000 / 1000 - _
                    tqVol1 / 1000 / 1000 / 1000 - _
                    tqVol2 / 1000 / 1000 / 1000 - _
                    tqVol3 / 1000 / 1000 / 1000 - _
                    stairsLandingVol / 1000 / 1000 / 1000 - _
                    tqVol4 / 1000 / 1000 / 1000

                ' When isAdd holds, the four list volumes are subtracted as returned, without the
                ' millimetre-cube scaling used above, and each formula piece is followed by a
                ' minus sign.
                If isAdd Then
                    calcResult.formula += tzLeftFormula & "-"
                    calcResult.result -= subQFGCVolLeft
                    calcResult.formula += tzRightFormula & "-"
                    calcResult.result -= subQFGCVolRight
                    calcResult.formula += tzLeftLtjFormula & "-"
                    calcResult.result -= subQFGCVolLeftLtj
                    calcResult.formula += tzRightLtjFormula & "-"
                    calcResult.result -= subQFGCVolRightLtj
                Else
                    ' Otherwise the QFGC intersection volume from a full intersection pass is
                    ' scaled to cubic metres and subtracted instead.
                    Dim interElem As WallVolInfo = CType(GetQQIntersectVolume(curSolid, curInterElem, tmpColl, countItem), WallVolInfo)
                    calcResult.formula += "-" & CTDbl(interElem.interQFGCVol / 1000 / 1000 / 1000)
                    calcResult.result -= interElem.interQFGCVol / 1000 / 1000 / 1000
                End If
            Else
                Dim tmpVolume As Double = curSolid.Volume
                ' Column caps present: every loaded deduction is measured by intersecting with
                ' curSolid, and the twelve returned volumes are subtracted from length times
                ' height times thickness.
                Dim interElem As WallVolInfo = CType(GetQQIntersectVolume(curSolid, curInterElem, tmpColl, countItem), WallVolInfo)
                calcResult.formula += "（" & CTDbl(wallLen / 1000) & _
                    "*" & CTDbl(height / 1000) & "*" & CTDbl(zPly / 1000) & "-(" & CTDbl(interElem.interZDVol / 1000 / 1000 / 1000) & _
                    "+" & CTDbl(interElem.interPoleVol / 1000 / 1000 / 1000) & "+" & CTDbl(interElem.InterRFQPoleVol / 1000 / 1000 / 1000) & "+" & CTDbl(interElem.interTWallVol / 1000 / 1000 / 1000) & "+" & CTDbl(interElem.interGirderVol / 1000 / 1000 / 1000) & "+" & CTDbl(interElem.InterRFQGirderVol / 1000 / 1000 / 1000) & "+" & CTDbl(interElem.interBoardVol / 1000 / 1000 / 1000) & "+" & CTDbl(interElem.interQFGCVol / 1000 / 1000 / 1000) & "+" & CTDbl(interElem.interMCDVol / 1000 / 1000 / 1000) & "+" & CTDbl(interElem.interQWallVol / 1000 / 1000 / 1000) & _
                    "+" & CTDbl(interElem.interStairsLanding / 1000 / 1000 / 1000) & "+" & CTDbl(interElem.interLJYVol / 1000 / 1000 / 1000)
                ' All terms are in millimetres, so the whole difference is divided once: 6000,
                ' 3000 and 200 give 3,600,000,000, which is 3.6 before intersections.
                calcResult.result += (wallLen * height * zPly - (interElem.interZDVol + interElem.interPoleVol + interElem.InterRFQPoleVol + _
                         interElem.interTWallVol + interElem.interGirderVol + interElem.InterRFQGirderVol + _
                         interElem.interBoardVol + interElem.interQFGCVol + interElem.interMCDVol + interElem.interQWallVol + _
                         interElem.interStairsLanding + interElem.interLJYVol)) / 1000 / 1000 / 1000
            End If
        Else
            '建筑墙需求体积
            Dim jbqBodyVol As Double = 0
            ' Revit reports solid volume in cubic feet; multiplying by 0.3048 three times converts
            ' to cubic metres, so 10 cubic feet gives about 0.283.
            Dim tmpVolume As Double = curSolid.Volume
            Dim interElem As WallVolInfo = Nothing
            jbqBodyVol = tmpVolume * 0.3048 * 0.3048 * 0.3048
            ' Non-rectangular walls skip all length and opening handling and rely only on the
            ' intersection volumes.
            interElem = CType(GetQQIntersectVolume(curSolid, curInterElem, tmpColl, countItem), WallVolInfo)
            calcResult.formula = "=" & CTDbl(jbqBodyVol) & _
                "-(" & CTDbl(interElem.interZDVol / 1000 / 1000 / 1000) & _
                    "+" & CTDbl(interElem.interPoleVol / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.InterRFQPoleVol / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.interTWallVol / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.interGirderVol / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.InterRFQGirderVol / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.interBoardVol / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.interQFGCVol / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.interMCDVol / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.interQWallVol / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.interStairsLanding / 1000 / 1000 / 1000) & "+" & _
                    CTDbl(interElem.interLJYVol / 1000 / 1000 / 1000)
            ' The divisions bind to the parenthesised deductions only, converting millimetre
            ' volumes to cubic metres while jbqBodyVol is already in cubic metres.
            calcResult.result = jbqBodyVol - (interElem.interZDVol + interElem.interPoleVol + interElem.InterRFQPoleVol + _
                     interElem.interTWallVol + interElem.interGirderVol + interElem.InterRFQGirderVol + _
                         interElem.interBoardVol + interElem.interQFGCVol + interElem.interMCDVol + interElem.interQWallVol + _
                         interElem.interStairsLanding + interElem.interLJYVol) / 1000 / 1000 / 1000
        End If

        ' Runs after every branch, passing tmpColl as built up by the helpers, together with the
        ' current type, countItem and the finished result.
        GetDedectionsCheckContent(curEle, tmpColl, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
