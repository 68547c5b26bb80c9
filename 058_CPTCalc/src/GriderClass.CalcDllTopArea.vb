' Computes a girder's top-area quantity for the current element by turning rule names in arrRule
' into element collections and flags, then subtracting pole length, cross-girder lengths, wall
' thickness and top deduction areas from the girder's width times length. Work is shared through
' locals that each step passes on in turn: pile, girderSidesWall and colCheckId go through the
' pole, HJD, wall, cross-girder and top-area calls in that order. The result and a readable
' formula are written into calcResult. calcResult is then passed to the mould step and to the
' deduction-check step.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports ElevationLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Sets calcResult.formula and calcResult.result, then hands calcResult and the gathered 3D
    ''' check ids to CalcGirderMould and GetDedectionsCheckContent, so it must run after the
    ''' instance collections (colKQZ, colTwall, colGirder and the others) are filled.
    ''' </summary>
    Private Sub CalcDllTopArea(ByVal listTopFace As List(Of Face), ByVal girderSides As CADLib.GraphicsBlock(),
                               ByVal dtLines As CADLib.GraphicsBlock(),
                               ByVal girderLen As Double,
                               ByVal xs As Double, ByVal arrRule As ArrayList, ByVal endCrossGirder As Collection,
                               ByVal colParallelGirderParam As Collection, wallArea4 As Double, ByVal wallArea3 As Double, ByVal colWall3DCheckId As Collection,
                   poleArea4 As Double, ByVal poleArea3 As Double, ByVal colPole3DCheckId As Collection,
                               ByVal colEndCrossWall As Collection, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim colYZ As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colFloor As Collection = Nothing
        Dim colSubWall As Collection = Nothing
        Dim colHJD As Collection = Nothing
        Dim bIsGLT As Boolean = False
        Dim bIsGBLCTQ As Boolean = False
        Dim bIsDT As Boolean = False
        '为了考虑板、梁、墙的共同嵌入的影响，暂时先把板梁墙遮挡的3维模型记录下来，以便输出到dll中，在dll中把梁遮挡
        '墙遮挡，板遮挡的体积合并。它们成立的前提条件是：
        '1、板梁、墙遮挡体积互不重叠
        '2、它们都不与布尔非相连构件相交
        Dim colCheckId As Collection = New Collection
        Dim bIsGJLCTQ As Boolean = False
        Dim bIsWall As Boolean = False      '遮挡的三维模型中有墙
        Dim colParallel As Collection = Nothing
        Dim colInterLjy As Collection = Nothing
        Dim interElem As GirderModuleInterElem = New GirderModuleInterElem
        Dim bIsMould As Boolean = True
        Dim bIsInterWall1 As Boolean = True
        Dim bIsInterWall2 As Boolean = True
        Dim bIsInterWall3 As Boolean = True
        Dim crossBackLen As Double, crossBackArea As Double, areaChaTu As Double
        Dim crossLen As Double, endCrossLen As Double, minCrossLen As Double

        ' Each rule is matched with an exact ArrayList.Contains on its name. If arrRule is Nothing
        ' or empty, every collection stays Nothing and every flag keeps its initial value, and the
        ' later calls still run with those Nothing arguments.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("梁上砖砌体扣减") Then
                colYZ = Me.colKQZ
                bIsGJLCTQ = True

                Dim numKQZ As Double = 0d
                For Each itemElement As Element In Me.colKQZ
                    If TypeOf itemElement Is FamilyInstance AndAlso DirectCast(itemElement, FamilyInstance).IsSlantedColumn Then
                        numKQZ += 1d
                    End If
                Next
            End If

            If arrRule.Contains("扣独立柱下梁底调幅") Then
            End If

            If arrRule.Contains("梁底抹灰") Then
                colSubWall = Me.colTwall
                bIsWall = True
            End If
            ' colGirder can be set by three different rules, but each of them assigns the same
            ' Me.colGirder, so their order does not matter.
            If arrRule.Contains("梁底压模") Then
                colGirder = Me.colGirder
                colParallel = colParallelGirderParam
                bIsGLT = True
            End If
            If arrRule.Contains("梁底模板") Then
                colFloor = Me.colFloor
            End If
            If arrRule.Contains("扣互交重叠部分") Then
                colHJD = Me.colHJD
            End If
            If arrRule.Contains("扣相交独立柱所占体积") Then
            End If
            If arrRule.Contains("独立梁") Then
                bIsGBLCTQ = True
            End If
            If arrRule.Contains("梁外边线长") Then
                colGirder = Me.colGirder
            End If
            If arrRule.Contains("梁两侧模板长(国标)") Then
                colGirder = Me.colGirder
                bIsGLT = True
            End If
            If arrRule.Contains("扣相互交点核減") Then
                bIsDT = True
            End If

            If arrRule.Contains("梁侧的独立柱或构造柱") Then
                colInterLjy = Me.colLJY
            End If

            ' bIsInterWall1 to bIsInterWall3 already start True, so these three rule branches only
            ' change interElem.colInterTWall and bIsWall. All three assign the same Me.colTwall.
            If arrRule.Contains("梁底抹灰") OrElse arrRule.Contains("扣墙与梁重叠部分") Then
                interElem.colInterTWall = Me.colTwall
                bIsInterWall1 = True
                bIsWall = True
            End If

            If arrRule.Contains("扣墙暗柱所包裹的部分梁长") Then
                interElem.colInterTWall = Me.colTwall
                bIsInterWall2 = True
                bIsWall = True
            End If

            If arrRule.Contains("扣墙垛") Then
                interElem.colInterTWall = Me.colTwall
                bIsInterWall3 = True
                bIsWall = True
            End If

            ' These rules take their collection from FilterIntersectElement applied to curEle. The
            ' rules further down assign the instance collections directly.
            If arrRule.Contains("扣金属结构件") Then
                interElem.colInterMTJ = FilterIntersectElement(curEle, Me.colMtj, True)
                If interElem.colInterMTJ IsNot Nothing Then
                    Dim numMTJ As Integer = interElem.colInterMTJ.Count
                End If
            End If

            If arrRule.Contains("扣梁上模坑") OrElse arrRule.Contains("分模坑") Then
                interElem.colInterDLJC = FilterIntersectElement(curEle, Me.colDLJC, True)
                If interElem.colInterDLJC IsNot Nothing Then
                    Dim numDLJC As Integer = interElem.colInterDLJC.Count
                End If
            End If

            If arrRule.Contains("梁上斜楼板扣减") Then
                interElem.colInterJSJ = FilterIntersectElement(curEle, Me.colJSJ, True)
                If interElem.colInterJSJ IsNot Nothing Then
                    Dim numJSJ As Integer = interElem.colInterJSJ.Count
                End If
            End If

            If arrRule.Contains("扣相交位置处的墙体重叠部分") Then
                interElem.colInterJCL = FilterIntersectElement(curEle, Me.colJCL, True)
                If interElem.colInterJCL IsNot Nothing Then
                    Dim numJCL As Integer = interElem.colInterJCL.Count
                End If
            End If

            If arrRule.Contains("扣梁上厕浴沟") OrElse arrRule.Contains("扣梁底厕浴沟") Then
                interElem.colInterTXJC = FilterIntersectElement(curEle, Me.colTXJC, True)
                If interElem.colInterTXJC IsNot Nothing Then
                    Dim numTXJC As Integer = interElem.colInterTXJC.Count
                End If
            End If

            If arrRule.Contains("扣梁上水池") Then
                interElem.colInterSBJC = FilterIntersectElement(curEle, Me.colSBJC, True)
                If interElem.colInterSBJC IsNot Nothing Then
                    Dim numSBJC As Integer = interElem.colInterSBJC.Count
                End If
            End If

            If arrRule.Contains("独立柱") Then
                interElem.colInterYZZ = Me.colYZZ
            End If
            If arrRule.Contains("矩形砼梁") Then
                interElem.colInterYZL = Me.colYZL
            End If
            ' This rule and the next both copy into the same interElem.colInterYZQ through
            ' CopyCollection, so when both rules are present that target receives both sources.
            If arrRule.Contains("现浇板式楼梯") Then
                CopyCollection(Me.colYZQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("圈梁") Then
                CopyCollection(Me.colYZNEQ, interElem.colInterYZQ)
            End If
            If arrRule.Contains("埋板") Then
                interElem.colInterYZB = Me.colYZB
            End If
            If arrRule.Contains("圆形梁") Then
                interElem.colInterYZYTB = Me.colYZYTB
                If interElem.colInterYZYTB IsNot Nothing Then
                    Dim numYZYTB As Integer = interElem.colInterYZYTB.Count
                End If
            End If
            If arrRule.Contains("L形梁") Then
                interElem.colInterYZKTB = Me.colYZKTB
                If interElem.colInterYZKTB IsNot Nothing Then
                    Dim numYZKTB As Integer = interElem.colInterYZKTB.Count
                End If
            End If
            If arrRule.Contains("L形梁_新") Then
                interElem.colInterYZLT = Me.colYZLT
                If interElem.colInterYZLT IsNot Nothing Then
                    Dim numYZLT As Integer = interElem.colInterYZLT.Count
                End If
            End If

        End If

        '专用的，用于墙体参与遮挡
        Dim pile As CADLib.GraphicsBlock() = Nothing
        ' These locals start as Nothing. Together with pile and colCheckId they are passed through
        ' the calls below in a fixed order, so each call receives whatever the earlier calls
        ' passed along.
        Dim girderSidesWall As Collection = Nothing
        Dim dtLinesWall As Collection = Nothing
        '柱长
        Dim poleLen As Double = Me.CalcPoleLen(Me.curEle, colYZ, 0d, pile, girderSidesWall, dtLinesWall, colCheckId)

        Dim colHJDCut As Collection = Nothing
        Dim hjdLen As Double = Me.CalcHJDLen1(colHJD, pile, girderSidesWall, colHJDCut, colCheckId)

        Dim colWidth As Collection = Nothing
        ' colSubWall is Nothing unless the wall-plaster rule matched, but SubstractTWallVol is
        ' called either way with the shared pile and girderSidesWall.
        SubstractTWallVol(colSubWall, 0, pile, girderSidesWall, colEndCrossWall, colWidth, New Collection)

        ' bIsGBLCTQ is forced True here whatever the rules say, so the first
        ' GetCrossGirderLengthArea2017_New branch is the one taken.
        bIsGBLCTQ = True
        Dim colDictCrossGirder As Collection = Nothing
        ' iUseNew is fixed at 1, so the 2017_New path runs. crossLen and endCrossLen are assigned
        ' only inside the iUseNew = 0 path, so in this path they keep their declared zero when
        ' used in the result.
        Dim iUseNew As Integer = 1
        Dim crossGirderLen As Double
        If iUseNew <> 0 Then
            If bIsGBLCTQ Then
                Me.GetCrossGirderLengthArea2017_New(Me.curEle, True, pile, colGirder, crossBackLen, crossBackArea, areaChaTu, colDictCrossGirder, crossGirderLen, colCheckId)
            Else
                Me.GetCrossGirderLengthArea2017_New(Me.curEle, False, pile, colGirder, crossBackLen, crossBackArea, areaChaTu, colDictCrossGirder, crossGirderLen, colCheckId)
            End If
            ' The cross-girder dictionary is handed to AddParam together with girderSidesWall
            ' before girderSidesWall reaches GetGirderTopSubArea.
            AddParam(girderSidesWall, colDictCrossGirder)
        End If

        If iUseNew = 0 Then
            If bIsGLT Then
                Dim eleArr As ElementArray = New ElementArray
                Dim arrCrossGirder As ElementArray = New ElementArray

                Dim crossLen2 As Double
                Dim colDictEndCrossGirder As Collection = Nothing
                Dim endLen As Double
                GetCrossGirderLength(colGirder, bIsGBLCTQ, True,
                                     pile, crossLen, endCrossLen, eleArr,
                                     arrCrossGirder, colDictCrossGirder,
                                     crossLen2, minCrossLen, colDictEndCrossGirder, colCheckId)

                SubEndPointGirder(Me.curEle, pile, eleArr, arrCrossGirder,
                              endCrossLen, crossLen, endLen,
                              colDictCrossGirder, colDictEndCrossGirder, colCheckId)
                AddParam(girderSidesWall, colDictCrossGirder)
            End If
        End If
        Dim wThick As Double = 0.0
        If bIsWall Then
            ' Wall check ids are stored with their text as the Collection key. The Contains test
            ' is needed because Collection.Add throws on a duplicate key. Items must be Integers,
            ' or the For Each conversion fails.
            For Each itm As Integer In colWall3DCheckId
                If Not colCheckId.Contains(itm.ToString) Then
                    colCheckId.Add(itm, itm.ToString)
                End If
            Next

            ' wThick is the difference of the two wall areas. For example, 1,200,000 minus 900,000
            ' gives 300,000, which becomes 0.3 in the result after the two divisions by 1000.
            wThick = wallArea4 - wallArea3
        End If
        Dim bzArea As Double = 0d
        Dim topCutArea As Double = 0d
        ' colParallel is passed in two argument positions. topCutArea and bzArea are read after
        ' this call, so they act as outputs of it.
        Dim topSubArea As Double = Me.GetGirderTopSubArea(colInterLjy,
                                                      girderSidesWall,
                                                      colFloor,
                                                      colParallel,
                                                      colParallel,
                                                      topCutArea, bzArea,
                                                      colCheckId)

        ' Folding topCutArea into crossBackArea means it is subtracted once, through
        ' crossBackArea, in the result.
        crossBackArea += topCutArea

        ' Runs only when the intersection-point rule matched, and receives the rule-selected
        ' floor, KQZ and wall collections along with colCheckId.
        If bIsDT Then
            Me.GetGirderDTAreaByEntity(Me.curEle, True, colFloor, xs, colYZ, colSubWall,
                                       dtLines, endCrossGirder, colCheckId, Nothing, Nothing, Nothing, Nothing)

        End If

        ' The formula text is built from the same variables, each scaled by /1000 or /1000/1000
        ' and converted with CTDbl. It is display text; the numeric value is computed separately
        ' on the next statement.
        calcResult.formula = "软件计算工程量=(梁宽度*((梁长-剪力墙腹板立面面积)*梁与金属结构件重叠部分长度 - 独立砖砌体立面投影扣减面积(内含异形独立柱所占体积) - 异形构件扣减面积 -（构造柱＋独立柱）投影面扣减面积 - 预制板梁外侧与墙体相互重叠部分体积 (外边线)- 梁与墙体重叠部分(内含 异形梁所占体积) * 泥浆比重)/1000000)=" +
                                   CTDbl(Me.width / 1000) + "*(" + CTDbl(girderLen / 1000) + "-" + CTDbl(
                                                         (crossLen + endCrossLen) / 1000) + "-" + CTDbl(
                                                             poleLen / 1000) + "-" + CTDbl(
                                                         wThick / 1000 / 1000) + "-" + CTDbl(
                                                         crossBackArea / 1000 / 1000) + "*" + CTDbl(
                                                         bzArea / 1000 / 1000) + ")/1000=" + CTDbl(
                                                                                    topSubArea / 1000 / 1000)

        ' Worked example with width 300, girderLen 6000, poleLen 400 and both cross lengths 0:
        ' 300/1000*5600/1000 gives 1.68. If wThick, crossBackArea, bzArea and topSubArea sum to
        ' 200,000, dividing by 1,000,000 gives 0.2, so with xs = 1 the result is 1.48.
        calcResult.result = (Me.width / 1000 * (girderLen - poleLen - crossLen - endCrossLen) / 1000 -
          (wThick + crossBackArea + bzArea + topSubArea) / 1000 / 1000) * xs

        ' The mould step runs after result is set and receives interElem plus all the flags chosen
        ' from the rules.
        CalcGirderMould(interElem, bIsMould, bIsInterWall1, bIsInterWall2, bIsInterWall3, bIsGBLCTQ, bIsDT, countItem, calcResult)

        ' This call runs last so that it receives colCheckId with every id added by the pole, HJD,
        ' cross-girder, wall and top-area steps.
        GetDedectionsCheckContent(listTopFace, colCheckId, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


End Class
