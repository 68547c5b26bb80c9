' Computes one quantity for the current girder element (curEle), steered by which rule values
' appear in arrRule. The rule checks decide which of the class's element collections (colKQZ,
' colTwall, colGirder, colFloor, colHJD, colLJY) are handed to the deduction steps; a collection
' left as Nothing gives that step no elements to work on. The steps then run in a fixed order:
' column lengths, openings, walls, side formwork areas, cross-girder ranges, single side faces and
' the bottom. They share girderPolySide, colPoleWall3D and the id collection col3DIds. The totals
' go into a formula string and a result, with lengths divided by 1000 and areas by 1000×1000, and
' the gathered ids go on to the deduction check.
Imports System.Data.SqlServerCe
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CptLib
Imports CptLib.BaseStruct
Imports ElevationLib
Imports ElevationLib.AutoCalcAreaNoGuiClass
Imports ElevationLib.BancasElementClass
Imports ElevationLib.fjdResultClass
Imports ElevationLib.indexClass
Imports ElevationLib.qtydataClass
Imports ElevationLib.realComponentClass
Imports ElevationLib.residtxtClass
Imports ElevationLib.StitterClass
Imports ElevationLib.structClass
Imports Func
Imports Graphics2DLib
Imports GraphicsMathLib
Imports LockClass
Imports ProjectXml
Imports RevitCXConversion
Imports RevitTranslateSolid


Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Sets calcResult.formula and calcResult.result only when isAnGirder is False; for an
    ''' isAnGirder girder it only adds the deduction check content to calcResult at the end.
    ''' </summary>
    Private Sub CalcDllSMZS(ByVal listSideFace As List(Of Face), ByVal bottom As Face,
                            ByVal girderSides() As GraphicsBlock, ByVal dtLines() As GraphicsBlock,
                            ByVal xs As Integer, ByVal isAnGirder As Boolean, ByVal arrRule As ArrayList,
                            ByVal endCrossGirder As Collection, ByVal colEndCrossWall As Collection,
                            ByVal colLJYParam As Collection,
                            ByVal colParallelGirder As Collection, ByVal colParallelGirderParam As Collection,
                            ByVal wallArea As Double, ByVal wallArea3 As Double, ByVal colWall3DCheckId As Collection,
                            ByVal poleArea As Double, ByVal poleArea3 As Double, ByVal colPole3DCheckId As Collection,
                            ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Each of these collections stays Nothing unless its rule value is found in arrRule below,
        ' so a missing rule means the matching deduction is called with no elements.
        Dim coltz As Collection = Nothing
        Dim colCrossGirder As Collection = Nothing
        Dim colqz As Collection = Nothing
        Dim colgz As Collection = Nothing
        Dim colQT As Collection = Nothing
        Dim colLJYSel As Collection = Nothing
        Dim colSZBS As Collection = Nothing

        Dim isNeedHjd As Boolean = False
        Dim isAngleGirder As Boolean = False

        Dim isNeedQT As Boolean = False
        Dim col3DIds As New Collection

        Dim is3DWall As Boolean = False
        Dim is3DPole As Boolean = False
        ' A Nothing or empty arrRule skips every rule check, so no neighbouring elements are
        ' deducted and is3DWall and is3DPole stay False.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(126)) Then
                coltz = colKQZ
                is3DPole = True
            End If
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(1286)) Then
            End If
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(131)) Then
                colgz = colTwall
                is3DWall = True
            End If
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(151)) Then
                colCrossGirder = colGirder
                isAngleGirder = True
            End If
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(134)) Then
                colqz = colFloor
            End If
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(620)) Then
                colQT = colHJD
            End If
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(1014)) Then
            End If
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(185)) Then
                isNeedQT = True
            End If
            ' Either this rule or rule 151 or rule 12968 makes colGirder the cross-girder source,
            ' so several rules can lead to the same input.
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(12956)) Then
                colCrossGirder = colGirder
                isNeedHjd = True
            End If
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(12968)) Then
                colCrossGirder = colGirder
                isAngleGirder = True
            End If
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(12958)) Then
            End If
            ' colSZBS is taken from the colLJYParam argument while colLJYSel comes from the
            ' class's colLJY; both are used in the side-face and bottom steps.
            If arrRule.Contains(ProjectXml.csrule2019.rule2019.GetRuleChildValue(353)) Then
                colSZBS = colLJYParam
                colLJYSel = colLJY
            End If
        End If
        Dim girderPolySide As GraphicsBlock() = Nothing
        Dim colPoleWall3D As Collection = Nothing
        Dim colPoleWallXPBack As Collection = Nothing
        ' girderPolySide, colPoleWall3D and col3DIds start empty here and are passed to every
        ' later step, so these calls must keep this order.
        CalcPoleLen(Me.curEle, coltz, 0, girderPolySide, colPoleWall3D, colPoleWallXPBack, col3DIds)

        '计算洞口
        Dim colHJDPoleXYZ As Collection = Nothing
        ' hjdSubArea is subtracted from length in the final formula, so it is treated there as a
        ' length, not an area.
        Dim hjdSubArea As Double = CalcHJDLen1(colQT, girderPolySide, colPoleWall3D, colHJDPoleXYZ, col3DIds)
        '计算砖墙或梁高
        Dim colPoleGzXYZ As Collection = Nothing
        SubstractTWallVol(colgz, 0, girderPolySide, colPoleWall3D, colEndCrossWall, colPoleGzXYZ, New Collection)
        '柱墙支模面积按顶面减底面10水平投影面积
        Dim colPoleWallSmArea As Collection = Nothing
        Dim colPoleWallSmArea200mm As Collection = Nothing
        ' Each girder side gets its own collection, seeded from colPoleWall3D: colPoleWallSmArea
        ' is used for girderSides(0) and colPoleWallSmArea200mm for girderSides(1).
        AddParam(colPoleWallSmArea, colPoleWall3D)
        AddParam(colPoleWallSmArea200mm, colPoleWall3D)
        '火/热烟道墙算2边
        Dim hyArea As Double = 0
        Dim hyg As Double = 0
        ' hyArea and hyg are subtracted from the result in both formula branches below.
        CalcModulePoleWallArea(Me.curEle, girderSides, True, False, True, True, True, True,
                               Nothing, coltz, colgz, False, PubModule.CGCondition, zcDownHeight, girderPolySide, 0, hyArea, hyg, colPoleWall3D, colPoleWallSmArea, colPoleWallSmArea200mm, col3DIds, 0, Nothing, 0, Nothing, 0, 0, Nothing)
        '计算主次梁范围
        Dim colDTJZL As Collection = Nothing
        Dim girderDT As Double = 0, girderDtTotalArea As Double = 0, girderDTlen As Double = 0
        Dim crossBottomArea As Double = 0

        ' Both flags are set True here whatever the rules gave, so the cross-girder block below
        ' runs and the first formula branch is the one taken.
        isNeedHjd = True
        isNeedQT = True
        Dim isNeedAddArea As Boolean
        If isNeedHjd = True Then
            isNeedAddArea = False
            ' isNeedAddArea is passed as False; girderDT, girderDtTotalArea and crossBottomArea
            ' from this call appear in the final formula.
            GetCrossGirderLengthArea2017_New(curEle, girderSides, isNeedQT, isNeedAddArea, girderPolySide, colPoleWallSmArea, colPoleWallSmArea200mm, colCrossGirder, girderDT, girderDtTotalArea, girderDTlen, colDTJZL, crossBottomArea, 0, col3DIds)
            ' The cross-girder regions in colDTJZL are added to both side collections and to
            ' colPoleWall3D so the side-face and bottom steps also take them into account.
            AddParam(colPoleWallSmArea, colDTJZL)
            AddParam(colPoleWallSmArea200mm, colDTJZL)
            AddParam(colPoleWall3D, colDTJZL)
        End If
        isAngleGirder = True

        '主次梁范围
        Dim beamArea As Double = 0
        Dim endPointToCrossGirderDis As Double = 0
        Dim sideGirderDis As Double = 0
        '墙脚线外面积
        Dim outWallDistance As Double = 0

        If isNeedHjd Then
        ElseIf isAngleGirder Then
            Dim lefts As New ElementArray
            Dim rights As New ElementArray
            Dim beamBtnLDRU As Double = 0
            Dim beamBtnRDRU As Double = 0
            Dim colBigGirdArea As Collection = Nothing
            GetCrossGirderLength(colCrossGirder, isNeedQT, girderPolySide, beamArea, endPointToCrossGirderDis, lefts, rights, colPoleWall3D, colDTJZL, beamBtnLDRU, beamBtnRDRU, colBigGirdArea, col3DIds)
            Dim arealjy As Double = 0
            SubEndPointGirder(Me.curEle, girderPolySide, lefts, rights, endPointToCrossGirderDis, beamArea, arealjy, colDTJZL, colBigGirdArea, col3DIds)
            AddParam(colPoleWall3D, colDTJZL)
        End If
        Dim wallHoleHeight As Double = 0, poleHoleHeight As Double = 0
        Dim poleHoleArea As Double = 0, wallHoleSurveyArea As Double = 0, wallHoleSmArea As Double = 0
        Dim subPoleArea As Double

        ' Ids are keyed by their string form and checked with Contains first, because
        ' Collection.Add throws on a duplicate key; this keeps each 3D check id only once even if
        ' a step already added it.
        If is3DWall Then
            For Each checkId As Integer In colWall3DCheckId
                If col3DIds.Contains(checkId.ToString) = False Then
                    col3DIds.Add(checkId, checkId.ToString)
                End If
            Next
        End If
        If is3DPole Then
            For Each checkId As Integer In colPole3DCheckId
                If col3DIds.Contains(checkId.ToString) = False Then
                    col3DIds.Add(checkId, checkId.ToString)
                End If
            Next
        End If
        '单侧墙面
        Dim singleSideWallArea As Double
        Dim singleSideWallHoleArea As Double
        ' Both sides share singleSideWallHoleArea and subPoleArea, and their results add up in
        ' singleSideWallArea; a Nothing girderSides leaves all three at zero.
        If girderSides IsNot Nothing Then
            singleSideWallArea += GetGirderSideSubModule(Me.curEle, girderSides(0), xs,
                                                         colqz, Nothing, colParallelGirder, colParallelGirderParam,
                                                         colPoleWallSmArea, Nothing, Nothing, colSZBS, Nothing, False, singleSideWallHoleArea, 0, 0, 0, subPoleArea, 0, col3DIds)
            singleSideWallArea += GetGirderSideSubModule(Me.curEle, girderSides(1), xs,
                                                         colqz, Nothing, colParallelGirder, colParallelGirderParam,
                                                         colPoleWallSmArea200mm, Nothing, Nothing, colSZBS, Nothing, False, singleSideWallHoleArea, 0, 0, 0, subPoleArea, 0, col3DIds)
        End If
        ' The bottom deduction is added to subPoleArea and uses the side-wall totals gathered just
        ' above.
        If isNeedQT Then subPoleArea += GetGirderBottomSubArea(colLJYSel, colPoleWall3D, colqz,
                                                                colParallelGirderParam, colParallelGirderParam, singleSideWallHoleArea, singleSideWallArea, col3DIds)
        ' The side hole area is added to girderDtTotalArea so it is subtracted together with the
        ' cross-girder area in the first formula.
        girderDtTotalArea += singleSideWallHoleArea

        Dim areadtjzl As Double = GetGirderDTAreaByEntity(Me.curEle, True, colqz, xs, coltz, colgz, dtLines, endCrossGirder, col3DIds, Nothing, Nothing, Nothing, Nothing)
        If isNeedHjd Then
            If isAnGirder = False Then
                ' The string uses the same terms as the result on the next line, for display; for
                ' example width 300, height 600 and length 6000 with no deductions gives (0.3 +
                ' 0.6 * 2) * (6 - 0 - 0)... .
                calcResult.formula = "(" & CTDbl(width / 1000) & " + " & CTDbl(height / 1000) & " * 2) * (" & CTDbl(length / 1000) & " - " & CTDbl(hjdSubArea / 1000) & " - " & CTDbl(girderDT / 1000) & ")-" & CTDbl(girderDtTotalArea / 1000 / 1000) & "-" & CTDbl(singleSideWallArea / 1000 / 1000) & "+" & CTDbl(crossBottomArea / 1000 / 1000) & "+" & CTDbl(areadtjzl / 1000 / 1000) & "-" & CTDbl(subPoleArea / 1000 / 1000) & "-" & CTDbl(hyArea / 1000 / 1000) & "-" & CTDbl(hyg / 1000 / 1000)
                ' The perimeter of the bottom and two sides times the net length gives an area in
                ' mm², which is then divided by 1000000; for example (300 + 600*2) * 6000 =
                ' 9000000 mm², which gives 9. Cross-girder bottom and areadtjzl are added, the
                ' other deductions are subtracted, and xs does not apply in this branch.
                calcResult.result = ((width + height * 2) * (length - girderDT - hjdSubArea) + areadtjzl + crossBottomArea - girderDtTotalArea - singleSideWallArea - subPoleArea - hyArea - hyg) / 1000 / 1000
            End If
        Else

            If isAnGirder = False Then
                calcResult.formula = "(" & CTDbl(width / 1000) & " + " & CTDbl(height / 1000) & " * 2) * (" & CTDbl(length / 1000) & " - " & CTDbl(beamArea / 1000) & " - " & CTDbl(endPointToCrossGirderDis / 1000) & " - " & CTDbl(sideGirderDis / 1000) &
                                     ")-" & CTDbl(wallHoleHeight / 1000 / 1000) & "-" & CTDbl(poleHoleHeight / 1000 / 1000) & "-" & CTDbl(poleHoleArea / 1000 / 1000) & "-" & CTDbl(wallHoleSurveyArea / 1000 / 1000) & "-" & CTDbl(wallHoleSmArea / 1000 / 1000) &
                                     "-" & CTDbl(hyArea / 1000 / 1000) & "-" & CTDbl(hyg / 1000 / 1000) & "-" & CTDbl(singleSideWallArea / 1000 / 1000) & "-" & CTDbl(subPoleArea / 1000 / 1000) & "-" & CTDbl(outWallDistance / 1000 / 1000)
                ' Here the perimeter-times-length area, less deductions, is multiplied by xs
                ' before converting to m², and outWallDistance is subtracted afterwards as an
                ' area.
                calcResult.result = ((width + height * 2) * (length - beamArea - endPointToCrossGirderDis - sideGirderDis) - hyArea - hyg - singleSideWallArea - subPoleArea) * xs / 1000 / 1000 - (outWallDistance / 1000 / 1000)

            End If
        End If

        ' Runs for every branch, including isAnGirder, and passes the side faces and all gathered
        ' 3D ids so calcResult gets its deduction check content.
        GetDedectionsCheckContent(listSideFace, col3DIds, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
