' Computes one girder's concrete volume in cubic metres from millimetre dimensions, and builds a
' readable formula string through the ByRef formula argument. Special components and
' non-rectangular girders take a solid-based path: gross volume by section shape, minus the summed
' intersection volumes that GetPolygonGirderIntersectVol reports. Plain rectangular girders
' instead shorten the girder length, then subtract separately computed volumes. The helper calls
' run in a fixed order, and later calls are handed the poleGraphyBlocks, colInterParallelArea and
' end-point collections from earlier ones.
Imports Autodesk.Revit.DB
Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy
#Region "工程量:核六级、核五级、核四级、核四B级、核四B级C型、常六级、常五级、常五B级、常四级、常四B级、简易二等人员掩蔽所、简易二等人员掩蔽所(战时物资库)、简易二等物资库、专业队队员掩蔽所"
    ''' <summary>
    ''' 计算梁体积
    ''' </summary>
    ''' <param name="girderInfo"></param>
    ''' <param name="girderInterElem"></param>
    ''' <param name="formula"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function calcGirderVol(ByVal girderInfo As GirderCalcInfo, girderInterElem As GirderVolInterELem,
                                   isSubSpecialCpt As Boolean, isDedGirderHead As Boolean, colTYTGParam As Collection, ByRef formula As String,
                                   isDedParallel1 As Boolean, isDedParallel2 As Boolean, isDedUnparallel As Boolean,
                                    ByRef col3DCheckId As Collection, countItem As String) As Double
        Dim result As Double = 0
        Dim unionVol As Double = 0 '交叉体积
        ' Reaching the Else branch means IsRect is True and isSubSpecialCpt is False, so that
        ' branch only handles plain rectangular girders.
        If isSubSpecialCpt OrElse girderInfo.IsRect = False Then
            ' Each interXxxVol field comes back in cubic millimetres; they are converted and
            ' subtracted together below.
            Dim girderVolInfo As GirderVolInfo = GetPolygonGirderIntersectVol(girderInfo, girderInterElem, isDedParallel1, isDedParallel2, isDedUnparallel, col3DCheckId)
            If girderInfo.IsRect Then
                formula = "L梁*B梁*H梁:" & CTDbl(girderInfo.width / 1000) & "*" & CTDbl(girderInfo.height / 1000) & "*" &
                            CTDbl(girderInfo.length / 1000)
                ' Millimetres are divided by 1000 before multiplying, so the result is already in
                ' cubic metres, e.g. 300 x 600 x 6000 mm gives 0.3*0.6*6 = 1.08.
                result = (girderInfo.width / 1000 * (girderInfo.height / 1000) * (girderInfo.length / 1000))
            ElseIf girderInfo.IsCantilevelred = True Then
                formula = "L梁*(S左+S右+Math.Sqrt(S左*S右))/3:" & CTDbl(girderInfo.leftSideArea / 1000 / 1000) &
                            "+" & CTDbl(girderInfo.leftSideArea / 1000 / 1000) & "+" & CTDbl(girderInfo.rightSideArea / 1000 / 1000) & "+" &
                            CTDbl(girderInfo.rightSideArea / 1000 / 1000) & "+" & CTDbl(girderInfo.length / 1000)
                ' This is the frustum formula L*(S1+S2+sqrt(S1*S2))/3, applied in mm and then
                ' divided by 1000 three times. Example: S1 = 0.36e6 mm², S2 = 0.09e6 mm², sqrt =
                ' 0.18e6, sum/3 = 0.21e6, times L 5000 gives 1.05e9 mm³, which is 1.05 m³.
                result = ((girderInfo.leftSideArea + girderInfo.rightSideArea + Math.Sqrt(girderInfo.leftSideArea * girderInfo.rightSideArea)) / 3) * girderInfo.length / 1000 / 1000 / 1000
            Else
                formula = "S*L:" & CTDbl(girderInfo.leftSideArea / 1000 / 1000) & "*" & CTDbl(girderInfo.length / 1000)
                ' A girder with a constant section uses the left side area as its area; mm² times
                ' mm is divided by 1e9 to give m³.
                result = (girderInfo.leftSideArea * girderInfo.length / 1000 / 1000 / 1000)
            End If
            formula &= "-交叉体积:" & CTDbl(girderVolInfo.interXGVol / 1000 / 1000 / 1000) & "-" & CTDbl(girderVolInfo.interMTJVol / 1000 / 1000 / 1000) &
                    "-" & CTDbl(girderVolInfo.interDLJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(girderVolInfo.interJSJVol / 1000 / 1000 / 1000) &
                    "-" & CTDbl(girderVolInfo.interJCLVol / 1000 / 1000 / 1000) & "-" & CTDbl(girderVolInfo.interTXJCVol / 1000 / 1000 / 1000) &
                    "-" & CTDbl(girderVolInfo.interSBJCVol / 1000 / 1000 / 1000) & "-" & CTDbl(girderVolInfo.interZMVol / 1000 / 1000 / 1000) &
                    "-" & CTDbl(girderVolInfo.interPoleVol / 1000 / 1000 / 1000) & "-" & CTDbl(girderVolInfo.interHJDVol / 1000 / 1000 / 1000) &
                    "-" & CTDbl(girderVolInfo.interGirderVol / 1000 / 1000 / 1000) & "-" & CTDbl(girderVolInfo.interTWallVol / 1000 / 1000 / 1000) &
                    "-" & CTDbl(girderVolInfo.interBoardVol / 1000 / 1000 / 1000) & "-" & CTDbl(girderVolInfo.interTYTGVol / 1000 / 1000 / 1000)
            ' The divisions use 1000 three times, so the total of the fourteen intersection
            ' volumes is in m³, matching result before it is subtracted.
            unionVol = (girderVolInfo.interXGVol + girderVolInfo.interMTJVol + girderVolInfo.interDLJCVol + girderVolInfo.interJSJVol + girderVolInfo.interJCLVol +
                    girderVolInfo.interTXJCVol + girderVolInfo.interSBJCVol + girderVolInfo.interZMVol + girderVolInfo.interPoleVol +
                    girderVolInfo.interHJDVol + girderVolInfo.interTWallVol + girderVolInfo.interGirderVol + girderVolInfo.interBoardVol +
                    girderVolInfo.interTYTGVol) / 1000 / 1000 / 1000
            result = result - unionVol
        Else
            Dim dblGirderLen As Double = 0 '梁长度
            Dim twLen As Double = 0 '剪掉通风墙的长度
            Dim poleGraphyBlocks As CadLib.GraphicsBlock() = Nothing
            Dim colInterParallelArea As Collection = Nothing
            Dim colInterParallelVol As Collection = Nothing
            Dim colIntersectCPT As Collection = Nothing '相贯体的实体
            Dim colAllTWallVol As Collection = Nothing '所有通风墙的体积,用于减去多余的扣减的翻柱长度
            ' The returned value is a length inside columns that shortens the girder. The
            ' dblGirderLen, poleGraphyBlocks and parallel-area/volume variables start as zero or
            ' Nothing, and later calls use them after this call.
            Dim gatherPoleLen As Double = CalcPoleLen(girderInfo, girderInterElem.colInterPole, girderInterElem.colInterRFQPole,
                                            dblGirderLen, poleGraphyBlocks, colInterParallelArea, colInterParallelVol,
                                            col3DCheckId)
            ' This must follow CalcPoleLen, because it is given the poleGraphyBlocks and
            ' colInterParallelArea that were left after that call.
            SubstractTWallLen(girderInfo, girderInterElem.colInterTWall, twLen, poleGraphyBlocks, colInterParallelArea,
                              colIntersectCPT, colAllTWallVol, col3DCheckId) '减去通风墙长度
            Dim sglStartXFGirderLen As Double = 0 '2020/10/14增加，起始面横向肋长度
            Dim sglEndXFGirderLen As Double = 0 '2020/10/14增加，终止面横向肋长度
            Dim dblEndPointLen As Double = 0
            Dim girderEndPntCol As Collection = Nothing '主梁在柱体内的端点集合
            Dim startHzGirderCol As New ElementArray '起始面横肋
            Dim endHzGirderCol As New ElementArray '终止面横肋
            Dim parallelGirderEnd As Collection = Nothing
            Dim zyXFLen As Double = 0 '主要横向肋
            Dim GnHzGirderLen As Double = 0
            ' sglStartXFGirderLen and sglEndXFGirderLen become length deductions below, while
            ' zyXFLen is subtracted as a volume, since it is divided by 1e9.
            GetCrossGirderLength(girderInfo, girderInterElem.colInterGirder, False, poleGraphyBlocks, sglStartXFGirderLen, sglEndXFGirderLen,
                                 startHzGirderCol, endHzGirderCol, girderEndPntCol, zyXFLen, GnHzGirderLen, parallelGirderEnd, col3DCheckId)  '计算横肋所扣减长度-1205
            SubEndPointGirder(girderInfo, poleGraphyBlocks, startHzGirderCol, endHzGirderCol, sglEndXFGirderLen, sglStartXFGirderLen, dblEndPointLen, girderEndPntCol,
                              parallelGirderEnd, col3DCheckId)
            ' girderEndPntCol is added into colInterParallelArea here so that the board-volume
            ' calculation on the next lines receives both.
            AddParam(colInterParallelArea, girderEndPntCol)
            Dim dblBoardArea As Double = 0
            Dim parallelToBoardVol As Double = 0 '旧平行的过梁体积
            Dim dedFZGVol As Double = GetGirderVolumeBoardAreaByEntity(girderInfo, girderInterElem.colInterBoard, colTYTGParam,
                                                            colInterParallelArea, parallelToBoardVol, dblBoardArea, col3DCheckId)
            formula = "L梁*B梁*H梁:" & CTDbl(girderInfo.width / 1000) & "*" & CTDbl(girderInfo.height / 1000) & "*(" &
                        CTDbl(girderInfo.length / 1000) & "-L柱内端面=" & CTDbl(gatherPoleLen / 1000) & "-起始面横向肋=" &
                        CTDbl(sglStartXFGirderLen / 1000) & "-终止面横向肋=" & CTDbl(sglEndXFGirderLen / 1000) & "-通风墙=" &
                        CTDbl(twLen / 1000) & ")-" & CTDbl(dblGirderLen / 1000 / 1000 / 1000) & "-" &
                        CTDbl(zyXFLen / 1000 / 1000 / 1000) & "-" & CTDbl(dedFZGVol / 1000 / 1000 / 1000) & "-旧平行的板面积=" &
                        CTDbl(dblBoardArea / 1000 / 1000 / 1000)
            ' Length deductions come first, e.g. 6000 - 400 - 200 - 200 - 0 mm leaves 5.2 m, and
            ' 0.3*0.6*5.2 = 0.936 m³. Then four volumes in mm³ are converted to m³, each rounded
            ' to three decimals, and subtracted.
            result = girderInfo.width / 1000 * (girderInfo.height / 1000) * (girderInfo.length / 1000 - gatherPoleLen / 1000 - sglStartXFGirderLen / 1000 -
                                sglEndXFGirderLen / 1000 - twLen / 1000) - Math.Round(dblGirderLen / 1000 / 1000 / 1000, 3) -
                Math.Round(zyXFLen / 1000 / 1000 / 1000, 3) - Math.Round(dedFZGVol / 1000 / 1000 / 1000, 3) - Math.Round(dblBoardArea / 1000 / 1000 / 1000, 3)
        End If
        ' No lower bound is applied, so large deductions can make the result negative.
        Return result
    End Function

#End Region

End Class
