' Computes one wall's volume in cubic metres and writes both the number and a readable formula
' string into resultInfo. First the rule keys in arrRule decide which intersecting element sets
' are copied into a WallInterElem, and whether any of them forces the deduction path. A
' rectangular wall with nothing to deduct uses length × height × thickness, less openings and
' sub-volumes gathered by several helper calls. Any other rectangular wall subtracts
' solid-intersection volumes from the gross box. A non-rectangular wall uses the Revit solid's own
' volume. Every path ends by passing the collected dedectionNotExist ids to
' GetDedectionsCheckContent.
Imports CptLib.CptUskinClass
Imports CadLib
Imports GraphicsLib
Imports System.Math
Imports Func
Imports Graphics
Imports CptLib.CptFlashingClass
Imports CptCalcMath
Imports ArxDataLib
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Linq
Imports Autodesk.Revit.Attributes
Imports View = Autodesk.Revit.DB.View
Imports DevExpress.Utils.TxtFileHelper
Imports DevExpress.CodeParser
Imports CptLib
Imports GraphicsBlock = CadLib.GraphicsBlock

Partial Public Class WallClass : Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 0 << 双弯抱柱墙
    ''' </summary>
    ''' <param name="wallLen"></param>
    ''' <param name="curSolid"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="colTWall1"></param>
    ''' <param name="colGirder1"></param>
    ''' <param name="colGirder2"></param>
    ''' <param name="colFloor1"></param>
    ''' <param name="colFloor2"></param>
    ''' <param name="girderHeight"></param>
    ''' <param name="colGirderBoard3DCheckId"></param>
    ''' <param name="onlyGirderHeight"></param>
    ''' <param name="colGirder3DCheckId"></param>
    ''' <param name="rfqGirderVol"></param>
    ''' <param name="subMCArea"></param>
    ''' <param name="doorFormula"></param>
    ''' <param name="baywindowsFormu"></param>
    ''' <param name="widthHoles"></param>
    ''' <param name="heightHoles"></param>
    ''' <param name="yxHoles"></param>
    ''' <param name="windowsFormula"></param>
    ''' <param name="mlcFormula"></param>
    ''' <param name="colMCD3DCheckId"></param>
    ''' <param name="isHaveGirder"></param>
    ''' <param name="mbHoleCondition"></param>
    ''' <param name="resultInfo"></param>
    ''' <remarks></remarks>
    Private Sub CalcTWallMBVol(ByVal wallLen As Double, ByVal curSolid As Solid, ByVal arrRule As ArrayList,
                               ByVal colTWall1 As Collection, ByVal colGirder1 As Collection, ByVal colGirder2 As Collection,
                               ByVal colFloor1 As Collection, ByVal colFloor2 As Collection,
                               ByVal girderHeight As Double,
                               ByVal colGirderBoard3DCheckId As Collection,
                               ByVal onlyGirderHeight As Double,
                               ByVal colGirder3DCheckId As Collection,
                               ByVal rfqGirderVol As Double,
                               ByVal subMCArea As Double,
                               ByVal doorFormula As String,
                               ByVal baywindowsFormu As String,
                               ByVal widthHoles() As Double,
                               ByVal heightHoles() As Double,
                               ByVal yxHoles() As Double, ByVal windowsFormula As String, ByVal mlcFormula As String,
                               ByVal colMCD3DCheckId As Collection,
                               ByVal isHaveGirder As Boolean, ByVal mbHoleCondition As Double,
                               ByRef resultInfo As CalcResult, ByVal countItem As String)
        ' Gathers the intersecting element sets chosen by the rules below. The whole object is
        ' handed to GetTQIntersectVolume on the deduction paths, while the formula path reads its
        ' members one by one.
        Dim inter As New WallInterElem
        ' Becomes True only when a filtered intersection set, one of the three collections YZYTB,
        ' YZKTB or YZLT, or an RFQ pole or girder list is non-empty. It alone picks between the
        ' two rectangular-wall branches.
        Dim isNeedDedectCheck As Boolean = False ''是否需要计算有关扣减的事件
        Dim colPole As Collection = Nothing
        Dim colNeedCalcPole As Collection = Nothing
        Dim colWall As Collection = Nothing
        Dim colGir As Collection = Nothing
        Dim colCalcGir As Collection = Nothing
        Dim colBoard As Collection = Nothing
        Dim colCalcBoard As Collection = Nothing
        Dim colMcDs As Collection = Nothing
        Dim colHoles As Collection = Nothing
        ' The flags and collections from here on start as False or Nothing. With a null or empty
        ' arrRule they stay that way, so a rectangular wall then falls into the plain formula
        ' branch with no deductions at all.
        Dim isCalcIntersectMiniWall As Boolean = False
        Dim isCalcHole As Boolean = False
        Dim girHeight As Double = 0
        Dim prec As String = ""
        Dim subArea As Double = 0
        Dim doorF As String = String.Empty
        Dim holeF As String = String.Empty
        Dim windF As String = String.Empty
        Dim bayF As String = String.Empty
        Dim mlcF As String = String.Empty
        ' Collects ids of deduction objects, keyed by their string form. The helpers add to it,
        ' and it is finally handed to GetDedectionsCheckContent so the result can report them.
        Dim dedectionNotExist As New Collection  ''''不存在的扣减对象
        Dim isCalcIntersectMiniGirder As Boolean = False
        Dim isCalcTCWall As Boolean = False
        Dim isCalcIntersectMiniBoard As Boolean = False

        ' Each rule key enables one kind of intersecting element. curEle and the colXxx sources
        ' used here are class-level state, not parameters of this method.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("构件-相交_墙_小型构件") Then ''计算相交_墙_小型构件时，小型规格线脚使用
                ' FilterIntersectElement narrows the class-wide set down to elements that touch
                ' curEle. Only a non-empty result switches on the deduction path.
                inter.colInterXG = FilterIntersectElement(curEle, colXG, True)
                If Not inter.colInterXG Is Nothing AndAlso inter.colInterXG.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_窗套") Then
                inter.colInterZD = FilterIntersectElement(curEle, colZD, True)
                If Not inter.colInterZD Is Nothing AndAlso inter.colInterZD.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_明梁条") Then
                inter.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
                If Not inter.colInterMTJ Is Nothing AndAlso inter.colInterMTJ.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_大理石装饰") OrElse arrRule.Contains("构件-相交_墙_大理石柱") Then
                inter.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
                If Not inter.colInterDLJC Is Nothing AndAlso inter.colInterDLJC.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_角花线") Then
                inter.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
                If Not inter.colInterJSJ Is Nothing AndAlso inter.colInterJSJ.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_角柱孔") Then
                inter.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
                If Not inter.colInterJCL Is Nothing AndAlso inter.colInterJCL.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_天花线") OrElse arrRule.Contains("构件-相交_墙_天花角线") Then ''图形方式
                inter.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
                If Not inter.colInterTXJC Is Nothing AndAlso inter.colInterTXJC.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_石膏阳角") Then
                inter.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
                If Not inter.colInterSBJC Is Nothing AndAlso inter.colInterSBJC.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_踢脚") Then
                inter.colInterZM = FilterIntersectElement(curEle, colZM, True)
                If Not inter.colInterZM Is Nothing AndAlso inter.colInterZM.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            ' The rule keys from here down to the girder and board rules only assign collections
            ' and never set isNeedDedectCheck. On their own they keep a rectangular wall in the
            ' formula branch.
            If arrRule.Contains("构件-相交_墙_柱(矩形柱,圆柱)") Then
                colPole = colKPole
                inter.listInterRFQPole = colRFQPole
            End If
            If arrRule.Contains("构件-相交_墙_柱(砖胎模)") Then
                colNeedCalcPole = colQPole
            End If
            ' Merges the two pole sources into inter.colInterPole. Either source may still be
            ' Nothing when its rule is absent.
            AddTwoCollection(colPole, colNeedCalcPole, inter.colInterPole)
            If arrRule.Contains("构件-相交_墙_灰缝带") Then
                inter.colInterHJD = colHJD
            End If
            ' colWall is set only by this rule and is later fed to CalcSubLen. Without the rule,
            ' CalcSubLen receives Nothing.
            If arrRule.Contains("构件-相交_墙_墙(求交墙形状体积)") Then
                inter.colInterTWall = colTWall1
                colWall = colTwall
            End If
            ' The three girder-related rules assign the same girder collections. Each one turns on
            ' a different flag, so any combination of flags can be True at once.
            If arrRule.Contains("构件-相交_墙_毛梯架") Then
                inter.colInterGirder = colGirder
                inter.listInterRFQGirder = colRFQGirder
                colGir = colGirder1
                colCalcGir = colGirder2
                isCalcIntersectMiniGirder = True
            End If
            If arrRule.Contains("构件-相交_墙_梁(求交造型,梁铁件)") OrElse arrRule.Contains("构件-相交_墙_梁(复杂砖胎膜,复杂木龙骨)") Then
                inter.colInterGirder = colGirder
                inter.listInterRFQGirder = colRFQGirder
                colGir = colGirder1
                colCalcGir = colGirder2
                isCalcTCWall = True
            End If

            If arrRule.Contains("构件-相交_墙_砖肋(复杂砖胎膜,复杂木龙骨)") Then
                inter.colInterGirder = colGirder
                inter.listInterRFQGirder = colRFQGirder
                colGir = colGirder1
                colCalcGir = colGirder2
                isCalcIntersectMiniBoard = True
            End If
            If arrRule.Contains("构件-相交_墙_毛地板") Then
                inter.colInterBoard = colFloor
                colBoard = colFloor1
                colCalcBoard = colFloor2
            End If
            If arrRule.Contains("构件-相交_墙_木特殊结构") OrElse arrRule.Contains("构件-相交_墙_木龙骨") Then
                colMcDs = colMC
                isCalcIntersectMiniWall = True
            End If
            ' The rule "构件-相交_墙_木龙骨" appears in both this test and the previous one. That single
            ' rule turns on both the MC source and the hole deduction.
            If arrRule.Contains("构件-相交_墙_扣减任意墙洞口") OrElse arrRule.Contains("构件-相交_墙_木龙骨") Then
                colHoles = colHole
                isCalcHole = True
            End If
            ' Merges the MC and hole sources into inter.colInterMCD, in the same way the pole
            ' sources were merged above.
            AddTwoCollection(colMcDs, colHoles, inter.colInterMCD)
            If arrRule.Contains("构件-相交_墙_装饰圆柱") Then
                inter.colInterYZZ = colYZZ
            End If
            If arrRule.Contains("构件-相交_墙_圆线条") Then
                inter.colInterYZL = colYZL
            End If
            If arrRule.Contains("构件-相交_墙_柱(圆线脚圆)") Then
                ' This copy and the next one both target inter.colInterYZQ, so with both rules
                ' present the two sources end up in one collection.
                CopyCollection(colYZQ, inter.colInterYZQ)
            End If
            If arrRule.Contains("构件-相交_墙_柱(圆线脚弧线脚)") Then
                CopyCollection(colYZNEQ, inter.colInterYZQ)
            End If
            If arrRule.Contains("构件-相交_墙_柱造型") Then
                inter.colInterYZB = colYZB
            End If
            ' Unlike the plain assignments above, these last three rules also force the deduction
            ' path whenever their collection is non-empty.
            If arrRule.Contains("构件-相交_墙_圆弧转角") Then
                inter.colInterYZYTB = colYZYTB
                If Not inter.colInterYZYTB Is Nothing AndAlso inter.colInterYZYTB.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_槽口") Then
                inter.colInterYZKTB = colYZKTB
                If Not inter.colInterYZKTB Is Nothing AndAlso inter.colInterYZKTB.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
            If arrRule.Contains("构件-相交_墙_成品装饰线") Then
                inter.colInterYZLT = colYZLT
                If Not inter.colInterYZLT Is Nothing AndAlso inter.colInterYZLT.Count > 0 Then
                    isNeedDedectCheck = True
                End If
            End If
        End If

        ' RFQ pole or girder lists carry extended data that the formula branch cannot deduct. Any
        ' non-empty list therefore forces the solid-intersection branch, whatever the rules set.
        If (Not inter.listInterRFQPole Is Nothing AndAlso inter.listInterRFQPole.Count > 0) OrElse
            (Not inter.listInterRFQGirder Is Nothing AndAlso inter.listInterRFQGirder.Count > 0) Then
            isNeedDedectCheck = True ''造型求体求出的梁柱，含有mbcn扩展数据，需要计算扣减
        End If
        ' isRectWall, height and ply are class-level state. height and ply are in the same
        ' millimetre units as wallLen, as the /1000 conversions in the formula text show.
        If isRectWall Then
            ' Formula branch. The volume is built from lengths and areas in millimetres, and every
            ' subtracted part is a volume in cubic millimetres that is divided by 1000³ only at
            ' the very end.
            If isNeedDedectCheck = False Then '''未涉及到扣减的值
                Dim colVol As Collection = Nothing
                Dim arrayGraphy() As GraphicsBlock = Nothing
                Dim interYZZVol As Double = 0
                Dim interYZLVol As Double
                Dim interYZQVol As Double
                Dim interYZNEQVol As Double
                Dim interYZBVol As Double
                Dim interPoleVol As Double
                Dim interRFQPoleVol As Double
                Dim interHJDVol As Double
                Dim lenTwallGraySubLen As Double
                Dim interGirderVol As Double
                Dim interBoardVol As Double
                ' colSubVolPole is reset on every call, so no pole sub-volumes from a previous
                ' wall carry over into this one.
                colSubVolPole = New Collection
                ''求出建筑构造，同时求出求墙与柱或砖胎膜的相交体积
                GetTWallSubPoleAndYZVol(inter.colInterYZL, inter.colInterPole, inter.colInterMCD, inter.listInterRFQPole, inter.colInterHJD, False,
                                        arrayGraphy, interYZLVol, interPoleVol, interRFQPoleVol, interHJDVol, colVol, dedectionNotExist, interYZQVol, inter.colInterYZQ, interYZBVol, inter.colInterYZB, interYZNEQVol, interYZZVol, inter.colInterYZZ)

                ''求多弯抱柱墙中的展开长，即子构件（弧形）的长度
                Dim lenTwallSubLen As Double = CalcSubLen(colWall, CurGraphy, False, arrayGraphy, colVol, Nothing, lenTwallGraySubLen, dedectionNotExist)

                ' Returns the girder and board depth that is taken off the wall height, and fills
                ' prec with extra text. That text is appended right after the height in the
                ' formula string.
                girHeight = GetWallAverGirderBoardPlyByEntity(curEle, isCalcIntersectMiniGirder, isCalcTCWall, isCalcIntersectMiniBoard, False, 1, colGir, inter.listInterRFQGirder,
                                                       rfqGirderVol, colBoard, colVol, dedectionNotExist, prec)
                ' Declared as Integer ahead of the loop below, so each id is converted to its
                ' string form when used as the collection key.
                Dim deId As Integer
                ' Openings are deducted only when the MC or hole rule is active. Otherwise subArea
                ' stays 0 and every opening formula piece stays empty, so the formula text shows
                ' consecutive " - " separators with nothing between them.
                If isCalcIntersectMiniWall OrElse isCalcHole Then
                    subArea = subMCArea ''扣减面积
                    ' mbHoleCondition is in square metres while the hole sizes are in millimetres,
                    ' hence the ×1000×1000. Example: a condition of 0.3 gives 300000 mm². A
                    ' 600×400 hole (240000) is kept, while an 800×500 hole (400000) is deducted.
                    ' Because the comparison is strict, a condition of 0 deducts every hole with a
                    ' positive area.
                    If Not (widthHoles Is Nothing AndAlso yxHoles Is Nothing) Then
                        If Not widthHoles Is Nothing Then
                            ' heightHoles is indexed with the same i, so it must be at least as
                            ' long as widthHoles.
                            For i As Integer = 0 To widthHoles.Length - 1
                                'mbHoleCondition值输入0时，则扣减所有
                                If widthHoles(i) * heightHoles(i) > mbHoleCondition * 1000 * 1000 Then
                                    subArea += widthHoles(i) * heightHoles(i)
                                End If
                            Next
                        End If

                        If Not yxHoles Is Nothing Then
                            For i As Integer = 0 To yxHoles.Length - 1
                                ' yxHoles already holds areas in square millimetres, so they are
                                ' compared with the same threshold directly and added unchanged.
                                If yxHoles(i) > mbHoleCondition * 1000 * 1000 Then
                                    subArea += yxHoles(i)
                                End If
                            Next
                        End If

                        ' The same threshold is passed so the formula lists exactly the holes that
                        ' were added to subArea. The next step drops the final character of any
                        ' non-empty returned text.
                        holeF = ReturnHoleFormula(widthHoles, heightHoles, yxHoles, mbHoleCondition * 1000 * 1000)
                        If Not (holeF Is Nothing OrElse holeF.Length = 0) Then
                            holeF = holeF.Substring(0, holeF.Length - 1)
                        End If
                    Else
                        holeF = ""
                    End If

                    ' The key is deId's string form, and Contains checks that key before Add. This
                    ' avoids the error that adding a duplicate key to a Collection raises when the
                    ' same id was already recorded by an earlier helper.
                    For Each deId In colMCD3DCheckId
                        If Not dedectionNotExist.Contains(deId) Then
                            dedectionNotExist.Add(deId, deId.ToString)
                        End If
                    Next

                    ' The door, window and other formula fragments are only shown in the text
                    ' here. Their areas are not added in this method and are expected to be part
                    ' of subMCArea.
                    doorF = doorFormula
                    windF = windowsFormula
                    mlcF = mlcFormula
                    bayF = baywindowsFormu
                End If
                Dim wallSolid As Solid = curSolid
                ' Calls the overload with explicit arguments. Its interGirderVol and interBoardVol
                ' arguments are the values subtracted in the result below, and girder and board
                ' intersections are counted here in addition to girHeight.
                GetTQIntersectVolume(wallSolid, isCalcIntersectMiniGirder, isCalcTCWall, isCalcIntersectMiniBoard,
                                     inter.colInterPole, inter.listInterRFQPole, colWall, colGir, inter.listInterRFQGirder,
                                     rfqGirderVol, colBoard, colCalcGir, colCalcBoard, Nothing, interGirderVol, interBoardVol, 0, dedectionNotExist, countItem)

                ' Lengths are shown in metres (/1000) and volumes in cubic metres (/1000³).
                ' lenTwallGraySubLen is divided and subtracted as a volume even though CalcSubLen
                ' returns it alongside a length.
                resultInfo.formula = "构件体积×(墙长" & CTDbl(wallLen / 1000) & " - 断开长" & CTDbl(lenTwallSubLen / 1000) & ")" & "×(墙高" & CTDbl(height / 1000) & prec &
                   " - " & doorF & " - " & holeF & " - " & windF & " - " & bayF & " - " & mlcF &
                   ")" & "×墙厚" & CTDbl(ply / 1000) & " - " & CTDbl(interYZZVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(interYZLVol / 1000 / 1000 / 1000) & " - " & CTDbl(interYZQVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(interYZNEQVol / 1000 / 1000 / 1000) & " - " & CTDbl(interYZBVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(interPoleVol / 1000 / 1000 / 1000) & " - " & CTDbl(interRFQPoleVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(interHJDVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(rfqGirderVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(lenTwallGraySubLen / 1000 / 1000 / 1000) &
                   " - " & CTDbl(interGirderVol / 1000 / 1000 / 1000) & " - " & CTDbl(interBoardVol / 1000 / 1000 / 1000)

                ' Net face area in square millimetres. Example: wallLen 5000, sub-length 200,
                ' height 3000, girHeight 300 and subArea 1000000 give 4800×2700−1000000 = 11960000
                ' mm². With ply 200 that is 2.392 m³ before the sub-volumes below are taken off.
                Dim tVol As Double = (wallLen - lenTwallSubLen) * (height - girHeight) - subArea
                ' Multiplying the area by ply turns it into cubic millimetres. Every subtracted
                ' value is also in cubic millimetres, and the single division by 1000³ converts
                ' the total to cubic metres.
                resultInfo.result = (tVol * ply - interYZZVol - interYZLVol - interYZQVol - interYZNEQVol - interYZBVol -
                                    interPoleVol - interRFQPoleVol - interHJDVol - rfqGirderVol -
                                    lenTwallGraySubLen - interGirderVol - interBoardVol) / 1000 / 1000 / 1000
            Else ''涉及到扣减的体积
                ' Deduction branch for a rectangular wall. The overload that takes the
                ' WallInterElem returns every intersection volume at once as a WallVolInfo.
                Dim wallSolid As Solid = curSolid

                Dim twallInterInfo As WallVolInfo = GetTQIntersectVolume(wallSolid, isCalcIntersectMiniGirder, isCalcTCWall,
                                                                         isCalcIntersectMiniBoard, inter,
                                                                         dedectionNotExist, countItem)
                ' The height here is the raw wall height, and no girder depth, opening area or
                ' sub-length appears. All deductions in this branch come only as intersection
                ' volumes.
                resultInfo.formula = "构件体积(墙长" & CTDbl(wallLen / 1000) & "×墙高" & CTDbl(height / 1000) &
                    "×墙厚" & CTDbl(ply / 1000) & " - " & CTDbl(twallInterInfo.interYZZVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interYZLVol / 1000 / 1000 / 1000) & " - " & CTDbl(twallInterInfo.interYZQVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interYZNEQVol / 1000 / 1000 / 1000) & " - " & CTDbl(twallInterInfo.interYZBVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interYZYTBVol / 1000 / 1000 / 1000) & " - " & CTDbl(twallInterInfo.interYZKTBVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interYZLTVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interXGVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interZDVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interMTJVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interJSJVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interJCLVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interSBJCVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interTXJCVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interDLJCVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interZMVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interPoleVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.InterRFQPoleVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interHJDVol / 1000 / 1000 / 1000) &
                    " - " & CTDbl(twallInterInfo.interTWallVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interGirderVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.InterRFQGirderVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interBoardVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interMCDVol / 1000 / 1000 / 1000)
                ' Gross box volume in cubic millimetres minus the sum of all intersection volumes,
                ' converted to cubic metres at the end. Each field in the formula text also
                ' appears in this sum, so text and result stay aligned.
                resultInfo.result = (wallLen * height * ply - (twallInterInfo.interYZZVol + twallInterInfo.interYZLVol + twallInterInfo.interYZQVol +
                                    twallInterInfo.interYZNEQVol + twallInterInfo.interYZBVol + twallInterInfo.interYZYTBVol + twallInterInfo.interYZKTBVol +
                                    twallInterInfo.interYZLTVol + twallInterInfo.interXGVol + twallInterInfo.interZDVol +
                                    twallInterInfo.interZMVol + twallInterInfo.interPoleVol +
                                    twallInterInfo.InterRFQPoleVol + twallInterInfo.interHJDVol + twallInterInfo.interTWallVol +
                                    twallInterInfo.interGirderVol + twallInterInfo.interTXJCVol + twallInterInfo.interDLJCVol +
                                    twallInterInfo.InterRFQGirderVol + twallInterInfo.interBoardVol + twallInterInfo.interMCDVol +
                                    twallInterInfo.interMTJVol + twallInterInfo.interJSJVol + twallInterInfo.interJCLVol + twallInterInfo.interSBJCVol)) / 1000 / 1000 / 1000
            End If
        Else
            ' Non-rectangular wall: the actual solid is used, since a length × height × thickness
            ' box would not match its shape.
            Dim wallSolid As Solid = curSolid
            ' Revit reports Solid.Volume in cubic feet, and 0.3048³ converts it to cubic metres.
            ' Example: 10 ft³ becomes about 0.283 m³. The value is already in cubic metres, so the
            ' formula text shows it without any further division.
            Dim wallVol As Double = wallSolid.Volume * 0.3048 * 0.3048 * 0.3048
            Dim twallInterInfo As WallVolInfo = GetTQIntersectVolume(wallSolid, isCalcIntersectMiniGirder, isCalcTCWall,
                                                                     isCalcIntersectMiniBoard, inter,
                                                                     dedectionNotExist, countItem)
            resultInfo.formula = "构件体积" & CTDbl(wallVol) & " - " & CTDbl(twallInterInfo.interYZZVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interYZLVol / 1000 / 1000 / 1000) & " - " & CTDbl(twallInterInfo.interYZQVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interYZNEQVol / 1000 / 1000 / 1000) & " - " & CTDbl(twallInterInfo.interYZBVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interYZYTBVol / 1000 / 1000 / 1000) & " - " & CTDbl(twallInterInfo.interYZKTBVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interYZLTVol / 1000 / 1000 / 1000) & " - " & CTDbl(twallInterInfo.interXGVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interZDVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interMTJVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interJSJVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interJCLVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interSBJCVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interTXJCVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interDLJCVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interZMVol / 1000 / 1000 / 1000) & " - " & CTDbl(twallInterInfo.interPoleVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.InterRFQPoleVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interHJDVol / 1000 / 1000 / 1000) &
                    " - " & CTDbl(twallInterInfo.interTWallVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interGirderVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.InterRFQGirderVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interBoardVol / 1000 / 1000 / 1000) &
                   " - " & CTDbl(twallInterInfo.interMCDVol / 1000 / 1000 / 1000)
            ' Only the summed intersection volumes, which are in cubic millimetres, are divided by
            ' 1000³, because division binds tighter than the subtraction. That result is then
            ' taken off wallVol, which is already in cubic metres.
            resultInfo.result = wallVol - (twallInterInfo.interYZZVol + twallInterInfo.interYZLVol + twallInterInfo.interYZQVol +
                                 twallInterInfo.interYZNEQVol + twallInterInfo.interYZBVol + twallInterInfo.interYZYTBVol + twallInterInfo.interYZKTBVol +
                                 twallInterInfo.interYZLTVol +
                                 twallInterInfo.interXGVol + twallInterInfo.interZDVol +
                                 twallInterInfo.interZMVol + twallInterInfo.interPoleVol +
                                     twallInterInfo.InterRFQPoleVol + twallInterInfo.interHJDVol + twallInterInfo.interTWallVol +
                                     twallInterInfo.interGirderVol + twallInterInfo.interTXJCVol + twallInterInfo.interDLJCVol +
                                     twallInterInfo.InterRFQGirderVol + twallInterInfo.interBoardVol + twallInterInfo.interMTJVol +
                                     twallInterInfo.interJSJVol + twallInterInfo.interJCLVol + twallInterInfo.interSBJCVol + twallInterInfo.interMCDVol) / 1000 / 1000 / 1000
        End If
        ''添加各种过滤项
        GetDedectionsCheckContent(curEle, dedectionNotExist, ElevationLib.MemoryProperDataClass.CurType, countItem, resultInfo)
    End Sub

End Class
