' Computes one quantity for the current element and writes its formula text and numeric result
' into a CalcResult, choosing among three geometric paths. Rule names in arrRule decide which of
' the class's neighbouring-element collections take part as deductions, merged into combined lists
' first. Walls are measured from their two side objects, while other elements use their solid's
' mould faces, with or without a projected cutting-face outline. Lengths run in millimetres and
' are divided by 1000 per dimension, so areas come out in square metres. listMCHLPObj is filled by
' the geometry helpers along the way and then passed to the deduction check.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.Math

Imports CptLib.EnumHelper
Imports ElevationLib.MemoryProperDataClass
Imports RevitTranCxSolid
Imports RevitGeometryLib
Imports RevitCXConversionLib
Imports TJConstructionProject
Imports NPOI.HSSF.UserModel
Imports ListIconSolid
Imports FormulaCalcLib
Imports ReportCommonLib
Imports Func
Imports IApplicationLib
Imports TJConstructionProject.BaoWenCommonForm
Imports CptLib
Imports CadLib

Partial Public Class WallClass


    Inherits BaoWenDecorateBase


#Region "子构件"
#End Region

    ''' <summary>
    ''' 计算梁、墙类目
    ''' </summary>
    ''' <param name="thisLen"></param>
    ''' <param name="arrRule"></param>
    ''' <param name="mcdArea"></param>
    ''' <param name="doorFormula"></param>
    ''' <param name="holeFormula"></param>
    ''' <param name="bayFormula"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub CalcLbMMH(ByVal thisLen As Double, ByVal arrRule As System.Collections.ArrayList, ByVal mcdArea As Double, ByVal doorFormula As String, ByVal holeFormula As String, ByVal bayFormula As String, ByVal windowFormula As String, ByRef calcRes As CalcResult, ByVal countItem As String)
        ' The four formula fragments and mcdTotalArea stay empty and zero unless a door or window
        ' rule is chosen, so openings then add no text and subtract nothing.
        Dim uniform As String = String.Empty
        Dim door As String = String.Empty
        Dim hole As String = String.Empty
        Dim bay As String = String.Empty
        Dim mcdTotalArea As Double = 0
        Dim cutFace As PlanarFace = Nothing
        Dim mcdPlaneLength As Double = 0
        Dim mcdBottomLen As Double = 0
        Dim mcdPlanarLeftCurve As Curve = Nothing
        Dim mcdPlanarRightCurve As Curve = Nothing
        Dim listWallPole As Collection = Nothing '墙上墩柱
        Dim listKPole As Collection = Nothing '洞口柱
        Dim listGPole As Collection = Nothing '构造柱
        Dim listQPole As Collection = Nothing '墙下条形基础墩柱
        Dim listFloor As Collection = Nothing '柱类构件
        Dim listTwall As Collection = Nothing '洞口上墙
        Dim listGirderWall As Collection = Nothing '板底梁上墙
        Dim listQwall As Collection = Nothing '窗过梁
        Dim listGirder As Collection = Nothing '板底梁
        Dim listBeam As Collection = Nothing '梁
        Dim listQL As Collection = Nothing
        Dim listFL As Collection = Nothing
        Dim listLB As Collection = Nothing
        Dim listMC As Collection = Nothing
        Dim DedectionLen As Double = 0
        Dim PPlanLkgndLen As Double = 0
        Dim SumLBDTLen As Double = 0
        Dim listLBDT As Collection = Nothing
        Dim listTemplete As Collection = Nothing
        Dim totalArea As Double = 0
        Dim allLBDTLen As Double = 0
        Dim SumLBLen As Double = 0
        Dim SumLB1Len As Double = 0
        Dim listLBLen As Collection = Nothing
        Dim listLBLen1 As Collection = Nothing
        Dim listLBLen2 As Collection = Nothing
        Dim flagSpecial As Boolean = False
        Dim flagK As Boolean = False
        Dim flagGL As Boolean = False
        ' This is the only list created up front: it collects intersecting objects from every
        ' later helper and feeds GetDedectionsCheckContent at the end.
        Dim listMCHLPObj As Collection = New Collection
        '整合部分规则:如果选择的具体项类型有洞口柱，则列项时就将它合并至柱类列项中，函数接口6
        '如果选择的具体项类型有构造柱，则列项时就将它合并至柱类列项中，函数接口7 
        '洞口柱与构造柱一起计算
        '一.墙整合与定义规则
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '1.柱整合
            If arrRule.Contains("洞口柱") Then '加入洞口柱
                listKPole = colKPole
            End If
            If arrRule.Contains("墙下条形基础墩柱") Then
                listQPole = colQPole '墙下条形基础墩柱
            End If
            If arrRule.Contains("构造柱") Then '加构造柱
                listGPole = colGPole
            End If
            ' Merging is chained: opening columns and strip-footing piers are combined first, then
            ' constructional columns are added, so listFloor holds all three column kinds that
            ' were chosen.
            Call AddTwoCollection(listKPole, listQPole, listWallPole) '先将洞口柱和墙下条形基础墩柱合并至柱类构件中
            Call AddTwoCollection(listWallPole, listGPole, listFloor) '再将构造柱和柱类构件合并至柱类构件中
            '2.墙上墙、窗过梁与墙整合
            If arrRule.Contains("洞口上墙") Then '加洞口上墙
                listTwall = colTwall
            End If
            If arrRule.Contains("窗过梁") Then '加窗过梁
                listQwall = colQwall
            End If
            ' listGirderWall combines walls above openings and window lintels. It is the wall list
            ' passed to length, wing-wall and intersection helpers.
            Call AddTwoCollection(listTwall, listQwall, listGirderWall)
            '3.梁与墙合并
            If arrRule.Contains("板底梁") Then '加板底梁
                listGirder = colGirder
            End If
            '4.墙下砖基础、一砖墙下条形砖基础列项至墙体积
            If arrRule.Contains("墙体矩形砖基础") Then '墙下砖基础计算体积
                listQL = colQL
            End If
            If arrRule.Contains("一砖墙下条形砖基础") Then '一砖墙下条形砖基础
                listFL = colFL
            End If
            ' listLB combines the two brick-footing kinds. GetQFHeight reads it below to split the
            ' height above and below the indoor floor.
            Call AddTwoCollection(listQL, listFL, listLB)
            '5.墙上门、墙上窗整合
            If arrRule.Contains("墙上门") OrElse arrRule.Contains("门") Then
                ' flagSpecial and flagK both mark that opening areas will be subtracted. listMC,
                ' the merged door and window list, goes to the girder crossing check.
                listLBDT = colMC
                flagSpecial = True   '新加一个True与False的参数，为了与功能两头计算的标准要求一致
            End If
            If arrRule.Contains("墙上窗") Then
                listTemplete = colHole
                flagK = True
            End If
            ''门、窗整合
            Call AddTwoCollection(listLBDT, listTemplete, listMC)
            '6.墙上板洞，统一加在洞口面积中
            If arrRule.Contains("墙上板洞") Then
                ' flagGL switches on wing-wall length, the non-parallel wall edges, and the
                ' corresponding option of GetLBMouldFaces.
                flagGL = True
            End If
            '7.梁
            If arrRule.Contains("") Then
                listBeam = colFloor
            End If
            '8 墙面勾缝计算
            If arrRule.Contains("梁板下、墙面装饰（宝文） ") Then
                ' All three collections are set together, but each branch uses a different subset:
                ' the wall branch uses colLB and colLB1, and the solid branches use colLB1 and
                ' colLB2.
                listLBLen = colLB
                listLBLen1 = colLB1
                listLBLen2 = colLB2
            End If
        End If
        Dim curGiGraphyArr() As GraphicsBlock = Nothing '简单多边形坐标数组
        ' The False argument is passed through unchanged. Wall branches use this result only when
        ' it holds exactly two side objects.
        Dim wallSideObjCol As Collection = GetWallSideObj(curEle, False)
        Dim listWallPoleObj As Collection = New Collection
        Dim tmpBlock As GraphicsBlock = Nothing
        Dim tmpBlock1 As GraphicsBlock = Nothing
        Dim tmpOutBlock As GraphicsBlock = Nothing
        Dim tmpOutBlock1 As GraphicsBlock = Nothing
        Dim SumWallLen As Double = 0
        '一.获取长度
        Call CalcSubLen(listGirderWall, CurGraphy, curGiGraphyArr, SumWallLen, listWallPoleObj)
        '2.计算DT(梁，墙，不含板底梁)
        Dim totalWingWall As Double = 0 'sdk计算侧面翼墙长度
        ' Wing-wall length is computed only when the wall-slab opening rule is chosen. Otherwise
        ' it stays zero and no end length is deducted.
        If flagGL Then         '洞口侧面面积
            totalWingWall = CalcDTLen(listGirderWall, listFloor, Nothing, Nothing, Nothing, Nothing, listMCHLPObj)
        End If
        If Not flagGL Then
            totalWingWall = 0
        End If
        Dim HFloor As Double = 0 '室内地坪以上的高度
        Dim HBase As Double = 0 '室内地坪一下的高度
        ' HFloor and HBase come back by reference and are both subtracted from the wall height in
        ' the result.
        GetQFHeight(listLB, HFloor, HBase)
        ' Copies the caller's opening formulas and area only when doors or windows are part of the
        ' rules.
        If flagSpecial Or flagK Then
            uniform = windowFormula
            door = doorFormula
            hole = holeFormula
            bay = bayFormula
            mcdTotalArea = mcdArea
        End If
        '二.获取宽度
        If Not TypeOf curEle Is Wall Then
            '2.确定洞口的四边形
            '2.1将所有破的墙的端面投影到所破的构件，求中点
            cutFace = CalcGeometry3D.GetCuttingFace(curEle)
            Dim newCurves As CurveArray = Nothing  '生成的CurveArray
            ' The projection route needs a family instance placed by a curve. Any other element
            ' with a cutting face falls back to the face's own edges.
            If cutFace IsNot Nothing AndAlso TypeOf curEle Is Autodesk.Revit.DB.FamilyInstance AndAlso TypeOf curEle.Location Is LocationCurve Then '' 族实例有可能圆柱等被链接的
                Dim cvArray As CurveArray = CalcTransform.GetInstanceGeometryByFamily(PubModule.m_doc, curEle, "", True, 0)
                ' Only the first curve's start point is projected. Its offset is applied to every
                ' curve, so the whole outline moves rigidly onto the cutting face.
                Dim vecFaceProjectPoint As IntersectionResult = cutFace.Project(cvArray.Item(0).GetEndPoint(0))
                If vecFaceProjectPoint IsNot Nothing Then
                    '求粘贴后的平移向量
                    Dim vecTrans As XYZ = vecFaceProjectPoint.XYZPoint - cvArray.Item(0).GetEndPoint(0)
                    newCurves = New CurveArray
                    For Each srcCurve As Curve In cvArray
                        Dim cv As Curve = srcCurve.CreateTransformed(Transform.CreateTranslation(vecTrans))
                        newCurves.Append(cv)
                    Next
                Else
                    ' If projection gives no result, the untranslated family curves are used as
                    ' they are.
                    newCurves = cvArray
                End If
            ElseIf cutFace IsNot Nothing Then
                newCurves = CalcGeometry3D.GetFaceEdgesToCurveArray(cutFace)
            End If
            '2.2 求宽度。此函数的key值为长和宽
            If newCurves IsNot Nothing Then
                ' The outline lengths and side curves come back by reference. If no outline was
                ' built, they keep their zero and Nothing defaults.
                Call GetTempleteBrushLength(PubModule.m_doc, curEle, Nothing, Nothing, newCurves, mcdPlaneLength, mcdBottomLen, mcdPlanarLeftCurve, mcdPlanarRightCurve)
            End If
        End If
        If TypeOf curEle Is Wall Then
            '1.墙体计算宽度及侧面算量
            If wallSideObjCol IsNot Nothing AndAlso wallSideObjCol.Count = 2 Then '此处表明墙体没有叠合情况，存在网格墙
                tmpBlock = wallSideObjCol.Item(1)
                ' Polyline side objects are replaced by the result of GetIntOutWallObj1. Other
                ' block kinds are used as they are.
                If TypeOf tmpBlock Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then '对polyLine对象有效，矩形对象内壁和外壁已是尺寸边，无须求相交线，其中一个为虚线除外
                    tmpBlock = GetIntOutWallObj1(CType(curEle, Wall), tmpBlock)
                End If
                GetWQMAreaBoardAreaByEntity(curEle, tmpBlock, 1, listFloor, listGirderWall, Nothing, listBeam, listLBLen, Nothing, totalArea, allLBDTLen, 0, SumLBLen, SumLB1Len, listMCHLPObj, New Collection)
            End If
            If wallSideObjCol IsNot Nothing AndAlso wallSideObjCol.Count = 2 Then
                ' VB Collection indexes start at 1, so Item(2) is the second of the two side
                ' objects.
                tmpBlock1 = wallSideObjCol.Item(2)
                If TypeOf tmpBlock1 Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then
                    tmpBlock1 = GetIntOutWallObj1(CType(curEle, Wall), tmpBlock1)
                End If
                GetWQMAreaBoardAreaByEntity(curEle, tmpBlock1, 1, listFloor, listGirderWall, Nothing, listBeam, listLBLen, Nothing, totalArea, allLBDTLen, 0, SumLBLen, SumLB1Len, listMCHLPObj, New Collection)
            End If
            ' The non-parallel edge objects are processed only under flagGL, again into the same
            ' accumulators.
            Dim listSlanObj As Collection = GetNotParallelEdges(curEle, False)
            If flagGL AndAlso listSlanObj IsNot Nothing AndAlso listSlanObj.Count = 2 Then '墙扣地模，模板和带面层墙体遮盖同样面积
                tmpOutBlock = listSlanObj.Item(1)
                If TypeOf tmpOutBlock Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then '对polyLine对象有效，矩形对象内壁和外壁已是尺寸边，无须求相交线，其中一个为虚线除外
                    tmpOutBlock = GetIntOutWallObj1(CType(curEle, Wall), tmpOutBlock)
                End If
                GetWQMAreaBoardAreaByEntity(curEle, tmpOutBlock, 1, listFloor, listGirderWall, Nothing, listBeam, listLBLen, Nothing, totalArea, allLBDTLen, 0, SumLBLen, SumLB1Len, listMCHLPObj, New Collection)
            End If
            If flagGL AndAlso listSlanObj IsNot Nothing AndAlso listSlanObj.Count = 2 Then '墙扣地模，模板和带面层墙体遮盖同样面积
                tmpOutBlock1 = listSlanObj.Item(2)
                If TypeOf tmpOutBlock1 Is PolyLineBlock AndAlso TypeOf curEle Is Wall Then '对polyLine对象有效，矩形对象内壁和外壁已是尺寸边，无须求相交线，其中一个为虚线除外
                    tmpOutBlock1 = GetIntOutWallObj1(CType(curEle, Wall), tmpOutBlock1)
                End If
                GetWQMAreaBoardAreaByEntity(curEle, tmpOutBlock1, 1, listFloor, listGirderWall, Nothing, listBeam, listLBLen, Nothing, totalArea, allLBDTLen, 0, SumLBLen, SumLB1Len, listMCHLPObj, New Collection)
            End If

            Dim listPoleObjCol As New Collection
            Dim listWallPoleCol As New Collection
            ' Pole lengths go into a new collection, which is then merged with the poles found by
            ' CalcSubLen.
            Call CalcPoleLen(listFloor, CurGraphy, False, curGiGraphyArr, 0, listWallPoleCol, listMCHLPObj)
            Call AddTwoCollection(listWallPoleCol, listWallPoleObj, listPoleObjCol)
            Dim MCHLPNum As Double = 0
            ' MCHLPNum comes back by reference and is subtracted from the result as an area.
            Call GetCrossGirderModule1(curEle, 1, False, listGirder, listLBLen1, listBeam, listQwall, listMC, Nothing, Nothing, listLB, listPoleObjCol, Nothing, 0, MCHLPNum, Nothing, listMCHLPObj, "")
            '板底梁上墙计算
            Dim uniformGW As String = ""
            Dim ColGirderPierceWall As New Collection
            ' The returned thickness is subtracted from the wall height, and uniformGW adds its
            ' own text to the formula.
            Dim SumGirderWallPly As Double = GetWallOverGirderBoardPlyByEntity(curEle, False, False, 1, False, listGirder, Nothing, Nothing, ColGirderPierceWall, listMCHLPObj, uniformGW)
            ' The formula is display text built separately from the result. Its terms and signs
            ' differ from the arithmetic in the next statement.
            calcRes.formula = "墙长度" + CTDbl(thisLen / 1000) + "-（梁算量1和梁算量2 " + CTDbl(totalWingWall / 1000 / 2) + "）" + "*墙高度 " + CTDbl(height / 1000) + uniformGW + "-（高度H11" + CTDbl(HBase / 1000) + "+" + "高度Hbase " + CTDbl(HFloor / 1000) + "）" +
                                uniform + door + hole + bay + "+" + CTDbl(totalArea / 1000 / 1000) + "+" + CTDbl(allLBDTLen / 1000 / 1000) + "+" + CTDbl(SumLB1Len / 1000 / 1000) + "+" + CTDbl(SumLBLen / 1000 / 1000) + "+墙长度 " + CTDbl(thisLen / 1000) + "*墙宽度 " + CTDbl(ply / 1000) + "+" + CTDbl(MCHLPNum / 1000 / 1000)
            ' Two wall faces times the net length and net height, plus the top face length times
            ' thickness, minus twice the opening area and the accumulated deductions. Example:
            ' thisLen 6000, totalWingWall 400, height 3000, no deductions, ply 200 gives
            ' 5800*3000*2/1e6 = 34.8 plus 6000*200/1e6 = 1.2, so 36.0.
            calcRes.result = (thisLen - totalWingWall / 2) * (height - SumGirderWallPly - HFloor - HBase) * 2 / 1000 / 1000 + thisLen * ply / 1000 / 1000 - mcdTotalArea / 1000 / 1000 * 2 - totalArea / 1000 / 1000 - allLBDTLen / 1000 / 1000 - SumLBLen / 1000 / 1000 - MCHLPNum / 1000 / 1000
            '扣模板计算
            Dim wallSideFaces As Collection = CalcGeometry3D.GetWallSideFaces(curEle)
            ' The deduction check runs over the wall's side faces with every intersecting object
            ' collected above, and it updates calcRes by reference.
            Call GetDedectionsCheckContent(wallSideFaces, listMCHLPObj, ElevationLib.MemoryProperDataClass.CurType, countItem, calcRes)
        ElseIf cutFace IsNot Nothing Then
            ' Fine-detail solids are united first. If that gives Nothing, one medium-detail solid
            ' is used instead.
            Dim eleSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            If eleSolid Is Nothing Then
                eleSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
            End If
            Dim sideArea As Double = 0
            Dim mouldFaces As Collection
            Dim faceCol As Collection = Nothing
            Dim mouldArea As Double = 0
            ' Mould faces are taken from the solid, and sideArea and mouldArea come back by
            ' reference. This branch then uses only mouldArea besides the outline width.
            mouldFaces = GetLBMouldFaces(curEle, eleSolid, sideArea, mouldArea, faceCol, Nothing, Nothing, True, flagGL, True, False)
            Dim beamArea As Double = 0
            Dim wallArea As Double = 0
            Dim otherArea As Double = 0
            Call GetIntersectModuleNotTangent(eleSolid, mouldFaces, listFloor, listGirderWall, listGirder, listBeam, listLBLen1, listLBLen2, Nothing, beamArea, wallArea, DedectionLen, SumLBDTLen, PPlanLkgndLen, otherArea, listMCHLPObj, countItem)
            ' Curve.Length is in Revit's internal feet, so multiplying by 304.8 turns it into
            ' millimetres before subtracting it from mcdBottomLen.
            calcRes.formula = "" + CTDbl(thisLen / 1000) + "" + CTDbl((mcdBottomLen - mcdPlanarLeftCurve.Length * 304.8) / 1000) + "-（梁算量1和梁算量2 " + CTDbl(mouldArea / 1000 / 1000) + "+" + CTDbl(beamArea / 1000 / 1000) + "" + CTDbl(wallArea / 1000 / 1000) + "" + CTDbl(DedectionLen / 1000 / 1000) + "+" + CTDbl(SumLBDTLen / 1000 / 1000) + "+" + CTDbl(PPlanLkgndLen / 1000 / 1000) + "" + CTDbl(otherArea / 1000 / 1000)
            ' Length times the outline width, plus mould area less every deduction. Example:
            ' thisLen 4000, mcdBottomLen 900, left curve 1 ft gives 4 * 0.5952 = 2.3808, before
            ' the area terms.
            calcRes.result = thisLen / 1000 * (mcdBottomLen - mcdPlanarLeftCurve.Length * 304.8) / 1000 + (mouldArea - beamArea - wallArea - DedectionLen - SumLBDTLen - PPlanLkgndLen - otherArea) / 1000 / 1000
        Else
            ' This branch covers non-wall elements without a cutting face. It uses the same solid
            ' fallback as the branch above.
            Dim unionSolid As Solid = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
            If unionSolid Is Nothing Then
                unionSolid = CalcGeometry3D.GetSolid(curEle, ViewDetailLevel.Medium)
            End If
            Dim solidSideArea As Double = 0
            Dim solidMouldFaces As Collection
            Dim solidFaceCol As Collection = Nothing
            Dim solidMouldArea As Double = 0
            solidMouldFaces = GetLBMouldFaces(curEle, unionSolid, solidSideArea, solidMouldArea, solidFaceCol, Nothing, Nothing, True, flagGL, True, False)
            Dim solidBeamArea As Double = 0
            Dim solidWallArea As Double = 0
            Dim solidOtherArea As Double = 0
            Call GetIntersectModuleNotTangent(unionSolid, solidMouldFaces, listFloor, listGirderWall, listGirder, listBeam, listLBLen1, listLBLen2, Nothing, solidBeamArea, solidWallArea, DedectionLen, SumLBDTLen, PPlanLkgndLen, solidOtherArea, listMCHLPObj, countItem)
            calcRes.formula = "" + CTDbl(solidSideArea / 1000 / 1000) + "-（梁算量1和梁算量2 " + CTDbl(solidMouldArea / 1000 / 1000) + "+" + CTDbl(solidBeamArea / 1000 / 1000) + "" + CTDbl(solidWallArea / 1000 / 1000) + "" + CTDbl(DedectionLen / 1000 / 1000) + "+" + CTDbl(SumLBDTLen / 1000 / 1000) + "+" + CTDbl(PPlanLkgndLen / 1000 / 1000) + "" + CTDbl(solidOtherArea / 1000 / 1000)
            ' Side area plus mould area less every deduction, in square metres. Example: 2,000,000
            ' side plus 500,000 mould minus 300,000 beam gives 2.2.
            calcRes.result = (solidSideArea + solidMouldArea - solidBeamArea - solidWallArea - DedectionLen - SumLBDTLen - PPlanLkgndLen - solidOtherArea) / 1000 / 1000
            ' As in the wall branch, the deduction check receives the mould faces and all
            ' collected objects. The cutting-face branch makes no such call.
            Call GetDedectionsCheckContent(solidMouldFaces, listMCHLPObj, ElevationLib.MemoryProperDataClass.CurType, countItem, calcRes)
        End If
    End Sub

End Class
