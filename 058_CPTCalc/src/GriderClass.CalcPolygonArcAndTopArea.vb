' Computes a girder's formwork (mould) area and its top area in polygon mode, and writes formula
' text and a numeric value into a CalcResult. CalcPolygonArcArea first turns the rule list into an
' interElem set of element collections and boolean flags. Only when the girder midline is an
' ArcBlock does it go on: it gets per-category deduction areas from
' GetPolygonGirderIntersectMouldArea1, and, when side faces intersect, it re-measures and replaces
' them with GetPolygonGirderIntersectMouldArea2, then subtracts them from the base area.
' CalcPolygonTopArea subtracts column and cross-girder top overlaps from a graphics block's area.
' Both read class-level state such as curEle and the col* collections, which must be filled before
' either runs.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports CptLib
Imports ElevationLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    '钢筋混凝土贴王
    '砂浆贴王
    '通过多边形模式获取模板面积，并获取主梁的各种扣减面积
Private Sub CalcPolygonArcArea(ByVal mouldFace As Collection, ByVal dtFace As Collection, ByVal listSideFace As List(Of Face), ByVal lowestFace As Face,
                               ByVal girderLength As Double, ByVal sideArea As Double, ByVal mouldArea As Double,
                               ByVal mouldLen As Double, ByVal lowestLen As Double, ByVal lowestArea As Double, ByVal dtArea As Double,
                               ByVal IsAnGirder As Boolean, ByVal zcHeight As Double, arrRule As ArrayList, ByVal colCrossGirder1 As Collection, ByVal colCrossGirder2 As Collection,
                               ByRef calcResult As CptLib.CalcResult, ByVal countItem As String,
                               ByVal zcHeightCondition As Double, ByVal plyCondition As Double, ByVal crossCondition As Double, ByVal sizeCondition As Boolean)
    '模块  ===没有减去下底模的长宽
    Dim interElem As New GirderModuleInterElem
    ' interMouldArea and interMouldLen copy the incoming values here, before any re-measurement
    ' below, and they are the figures the final result is built from.
    Dim interMouldArea As Double = mouldArea
    Dim interMouldLen As Double = mouldLen
' colInterSide is handed to both intersect-area helpers and then to GetDedectionsCheckContent at
' the end, so the same instance must be used throughout.
Dim colInterSide As New Collection
    ' These flags record which rule entries were present. All of them go to the intersect-area
    ' helpers, and IsGetZA and IsGetYP also go to the final side-face check.
    Dim IsGetYP As Boolean = False
    Dim IsGetZA As Boolean = False
    Dim IsGetTWall As Boolean = False
    Dim IsGetTWallByPole As Boolean = False
    Dim IsGetTWallBYGPSection As Boolean = False
    Dim IsGetZhuLiangByTwRatio As Boolean = False
    '使用求交集的方法获取扣减面积
    If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
        '相交构件集合赋值
        If arrRule.Contains(ModelingModule_one_strings.getString(4652)) Then '与构造柱相交
            ' Columns are taken as the whole colKQZ collection, without filtering against curEle.
            interElem.colInterPole = colKQZ
            Dim count As Double = 0
            For Each ele As Element In colKQZ
                If TypeOf ele Is FamilyInstance Then
                    If DirectCast(ele, FamilyInstance).IsSlantedColumn Then
                        count += 1
                    End If
                End If
            Next

        End If
        Dim dc As Double = 0
        If arrRule.Contains(ModelingModule_one_strings.getString(10960)) Then
            ' In this and the next several categories, the class-level collection is passed
            ' through FilterIntersectElement against curEle, and interElem keeps what it returns;
            ' a Nothing result leaves the local tally at zero.
            interElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
            If Not interElem.colInterZM Is Nothing Then
                dc = interElem.colInterZM.Count
            End If
        End If
        Dim dm As Double = 0
        If arrRule.Contains(ModelingModule_one_strings.getString(7518)) Then
            interElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
            If Not interElem.colInterMTJ Is Nothing Then
                dm = interElem.colInterMTJ.Count
            End If
        End If
        Dim db As Double = 0
        ' Either of two rule strings enables this category; the same holds for the category at 84.
        If arrRule.Contains(ModelingModule_one_strings.getString(7532)) OrElse arrRule.Contains(ModelingModule_one_strings.getString(7556)) Then
            interElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            If Not interElem.colInterDLJC Is Nothing Then
                db = interElem.colInterDLJC.Count
            End If
        End If
        Dim df As Double = 0
        If arrRule.Contains(ModelingModule_one_strings.getString(7602)) Then
            interElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            If Not interElem.colInterJSJ Is Nothing Then
                df = interElem.colInterJSJ.Count
            End If
        End If
        Dim dh As Double = 0
        If arrRule.Contains(ModelingModule_one_strings.getString(7614)) Then
            interElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            If Not interElem.colInterJCL Is Nothing Then
                dh = interElem.colInterJCL.Count
            End If
        End If
        Dim da As Double = 0
        If arrRule.Contains(ModelingModule_one_strings.getString(7480)) OrElse arrRule.Contains(ModelingModule_one_strings.getString(7504)) Then
            interElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)  '主梁和钢筋混凝土贴王相交
            If Not interElem.colInterTXJC Is Nothing Then
                da = interElem.colInterTXJC.Count
            End If
        End If
        Dim db_SBJC As Double = 0
        If arrRule.Contains(ModelingModule_one_strings.getString(10946)) Then
            interElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)  '主梁和砂浆贴王相交
            If Not interElem.colInterSBJC Is Nothing Then
                db_SBJC = interElem.colInterSBJC.Count
            End If
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12908)) Then
            ' Stairs, boards, HJD, TYTG, stairs landings and the YZ collections are assigned as
            ' whole class-level collections, with no filtering here.
            interElem.colInterStairs = colStairs
            If Not interElem.colInterStairs Is Nothing Then
                Dim dd = interElem.colInterStairs.Count
            End If
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12756)) Then
            ' Four different rules all set colInterTWall to colTwall. Only the flag set alongside
            ' distinguishes them, and several flags can be true at once.
            interElem.colInterTWall = colTwall
            IsGetTWall = True
        End If

        If arrRule.Contains(ModelingModule_one_strings.getString(4660)) OrElse arrRule.Contains(ModelingModule_one_strings.getString(12776)) Then
            interElem.colInterTWall = colTwall
            IsGetTWallByPole = True
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12918)) Then
            interElem.colInterTWall = colTwall
            IsGetTWallBYGPSection = True
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12806)) Then
            interElem.colInterTWall = colTwall
            IsGetZhuLiangByTwRatio = True
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(4702)) Then    '与交叉梁相交
            ' The cross-girder pair is assigned under three separate rules (here, 134 and 138), so
            ' any one of them is enough, and repeats just reassign the same two collections.
            interElem.colInterGirder1 = colCrossGirder1
            interElem.colInterGirder2 = colCrossGirder2
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(4678)) Then
            interElem.colInterBoard = colFloor
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(8316)) Then
            interElem.colInterHJD = colHJD
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12828)) Then
            interElem.colInterTYTG = colTYTG
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12956)) Then
            interElem.colInterGirder1 = colCrossGirder1
            interElem.colInterGirder2 = colCrossGirder2
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12968)) Then
            interElem.colInterGirder1 = colCrossGirder1
            interElem.colInterGirder2 = colCrossGirder2
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12980)) Then
            ' The rules for IsGetYP and IsGetZA set only flags and attach no collection.
            IsGetYP = True
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(4740)) Then
            IsGetZA = True
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12894)) Then
            interElem.colInterStairsLanding = colStairsLanding
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(12992)) Then
            interElem.colInterYX = colYX
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(13002)) Then
            interElem.colInterYP = colYP
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(11426)) Then
            interElem.colInterLJY = colLJY
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(11030)) Then
            interElem.colInterYZZ = colYZZ
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(11042)) Then
            interElem.colInterYZL = colYZL
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(11054)) Then
            ' Both this rule and the next copy into interElem.colInterYZQ through CopyCollection,
            ' so with both present that one collection is fed from colYZQ and from colYZNEQ.
            CopyCollection(colYZQ, interElem.colInterYZQ)
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(11066)) Then
            CopyCollection(colYZNEQ, interElem.colInterYZQ)
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(11082)) Then
            interElem.colInterYZB = colYZB
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(11094)) Then
            interElem.colInterYZYTB = colYZYTB
            If Not interElem.colInterYZYTB Is Nothing Then
                Dim count = interElem.colInterYZYTB.Count
            End If
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(11110)) Then
            interElem.colInterYZKTB = colYZKTB
            If Not interElem.colInterYZKTB Is Nothing Then
                Dim count = interElem.colInterYZKTB.Count
            End If
        End If
        If arrRule.Contains(ModelingModule_one_strings.getString(11126)) Then
            interElem.colInterYZLT = colYZLT
            If Not interElem.colInterYZLT Is Nothing Then
                Dim count = interElem.colInterYZLT.Count
            End If
        End If
    End If

    Dim isMidLineArc As Boolean = False
    ' Only an ArcBlock midline leads into the calculation below. For any other midline, this
    ' method writes no formula or result and only runs the two checks at the end.
    If TypeOf GriderMidLine Is ArcBlock Then
        isMidLineArc = True
    End If
    If isMidLineArc Then    '为圆弧
        '处理复杂形状，加入下底模
        Dim isInterSideArea As Boolean = False
        '模块
        Dim interModuleInfo As GirderModuleInfo = GetPolygonGirderIntersectMouldArea1(
            curEle, IsGetTWall, IsGetTWallByPole, IsGetTWallBYGPSection, IsGetZhuLiangByTwRatio, IsGetYP,
            mouldFace, dtFace, interElem, IsGetZA, lowestFace, dtArea, colInterSide, countItem, isInterSideArea
        )
        ' isInterSideArea comes back from the first helper. When it is true, the girder's lengths
        ' and areas are re-measured, and the deduction areas are recomputed by the second helper.
        If isInterSideArea Then
            Dim Mouldline As New List(Of Curve)
            Dim midLineIntersectSide As New List(Of Curve)
            Dim girderSolid = CreationClass.CreateGirderSolid(curEle)
            ' For a FamilyInstance or Wall with a LocationCurve, the curve-based measurement runs,
            ' and GoTo 1 skips the midline path to go straight to the second intersect-area call.
            If TypeOf curEle Is FamilyInstance OrElse TypeOf curEle Is Wall Then
                If Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                    ' Only this branch passes lowestLen; the midline variants below pass
                    ' lowestArea but not lowestLen.
                    GetPolygonGirderMBLength2(PubModule.m_app, curEle, mouldLen, 0, mouldArea, mouldFace, lowestFace, lowestLen, lowestArea, dtFace)
                    GoTo 1
                End If
            End If

            ' Otherwise the midline is cut against the sides. If any pieces result they drive the
            ' measurement, else the solid-only variant is used. Setting IsMouldOfArea here makes
            ' the result below use the area formula rather than length times girder length.
            GetMidLine1(curEle, midLineIntersectSide)
            IsMouldOfArea = True
            If midLineIntersectSide.Count > 0 Then
                GetPolygonGirderMBLength2(curEle, girderSolid, midLineIntersectSide, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face), dtFace)
            Else
                GetPolygonGirderMBLength3(curEle, girderSolid, mouldArea, mouldFace, lowestFace, lowestArea, listSideFace, New List(Of Face))
            End If
1:
            ' The second helper takes the same arguments as the first, without isInterSideArea,
            ' and its returned info replaces the first result.
            interModuleInfo = GetPolygonGirderIntersectMouldArea2(
            curEle, IsGetTWall, IsGetTWallByPole, IsGetTWallBYGPSection, IsGetZhuLiangByTwRatio, IsGetYP,
            mouldFace, dtFace, interElem, IsGetZA, lowestFace, dtArea, colInterSide, countItem
        )
        End If
        ' When IsGetZA is false, the bottom face is taken out of the mould figures. For example,
        ' interMouldLen 1500 with lowestLen 300 leaves 1200 for the length-based formula.
        If Not IsGetZA Then
            interMouldArea -= lowestArea
            interMouldLen -= lowestLen
        End If


        ' A result is written only when IsAnGirder is false, zcHeight and sideArea are within
        ' their limits, and sizeCondition is false. Otherwise calcResult's formula and result stay
        ' as they came in.
        If Not IsAnGirder AndAlso zcHeight <= zcHeightCondition AndAlso sideArea <= crossCondition AndAlso Not sizeCondition Then

            ' The remark is appended only when height-based counting is on and zcHeight exceeds
            ' PubModule.CGCondition; this is checked separately from zcHeightCondition above.
            If isGirderAmountByHeight AndAlso zcHeight > PubModule.CGCondition Then
                calcResult.remark &= ModelingModule_one_strings.getString(11614) & CTDbl(zcHeight) & ModelingModule_one_strings.getString(11628)
            End If
            ' Area mode divides by 1000 twice, so an interMouldArea of 7,200,000 gives 7.2. Length
            ' mode multiplies first, so interMouldLen 1200 and girderLength 6000 give 1200 × 6000
            ' / 1000 / 1000 = 7.2.
            If IsCantilevelred OrElse IsMouldOfArea Then
                calcResult.formula = ModelingModule_one_strings.getString(4952) & CTDbl(interMouldArea / 1000.0 / 1000.0)
                calcResult.result = interMouldArea / 1000.0 / 1000.0
            Else
                calcResult.formula = ModelingModule_one_strings.getString(14408) & CTDbl(interMouldLen / 1000.0) & ModelingModule_one_strings.getString(5786) &
                    CTDbl(girderLength / 1000.0)
                calcResult.result = interMouldLen * girderLength / 1000.0 / 1000.0
            End If
            ' The formula text lists each deduction category and then dtArea, matching the terms
            ' of the sum below, so the two should change together. dtArea is scaled by 1/1,000,000
            ' and added, while the module values are subtracted as returned, with no scaling here.
            calcResult.formula &= ModelingModule_one_strings.getString(11170) & CTDbl(interModuleInfo.interYZZModule) &
                ModelingModule_one_strings.getString(11186) & CTDbl(interModuleInfo.interYZLModule) &
              ModelingModule_one_strings.getString(11202) & CTDbl(interModuleInfo.interYZQModule) &
              ModelingModule_one_strings.getString(11218) & CTDbl(interModuleInfo.interYZNEQModule) &
              ModelingModule_one_strings.getString(11256) & CTDbl(interModuleInfo.interYZBModule) &
              ModelingModule_one_strings.getString(11272) & CTDbl(interModuleInfo.interYZYTBModule) &
              ModelingModule_one_strings.getString(11292) & CTDbl(interModuleInfo.interYZKTBModule) &
              ModelingModule_one_strings.getString(11312) & CTDbl(interModuleInfo.interYZLTModule) &
              ModelingModule_one_strings.getString(7692) & CTDbl(interModuleInfo.interMTJModule) &
              ModelingModule_one_strings.getString(7710) & CTDbl(interModuleInfo.interDLJCModule) &
              ModelingModule_one_strings.getString(7754) & CTDbl(interModuleInfo.interJSJModule) &
              ModelingModule_one_strings.getString(7770) & CTDbl(interModuleInfo.interJCLModule) &
              ModelingModule_one_strings.getString(7786) & CTDbl(interModuleInfo.interTXJCModule) &
              ModelingModule_one_strings.getString(11238) & CTDbl(interModuleInfo.interSBJCModule) &
              ModelingModule_one_strings.getString(11344) & CTDbl(interModuleInfo.interZMModule) &
              ModelingModule_one_strings.getString(7742) & CTDbl(interModuleInfo.interPoleModule) &
              ModelingModule_one_strings.getString(7918) & CTDbl(interModuleInfo.interHJDModule) &
              ModelingModule_one_strings.getString(7834) & CTDbl(interModuleInfo.interGirderModule) &
              ModelingModule_one_strings.getString(5534) & CTDbl(interModuleInfo.interTWallModule) &
              ModelingModule_one_strings.getString(11358) & CTDbl(interModuleInfo.interBoardModule) &
              ModelingModule_one_strings.getString(14438) & CTDbl(interModuleInfo.interStairsModule) &
              ModelingModule_one_strings.getString(13718) & CTDbl(interModuleInfo.interStairsLandingModule) &
              ModelingModule_one_strings.getString(14452) & CTDbl(interModuleInfo.interYPModule) &
              ModelingModule_one_strings.getString(5108) & CTDbl(interModuleInfo.interTYTGModule) &
              ModelingModule_one_strings.getString(14466) & CTDbl(interModuleInfo.interYXModule) &
              ModelingModule_one_strings.getString(11486) & CTDbl(interModuleInfo.interLJYModule) &
              ModelingModule_one_strings.getString(14422) & CTDbl(dtArea / 1000.0 / 1000.0)
            '交集减面积合并计算
            calcResult.result += dtArea / 1000.0 / 1000.0 - (
            interModuleInfo.interYZZModule + interModuleInfo.interYZLModule + interModuleInfo.interYZQModule + interModuleInfo.interYZNEQModule + interModuleInfo.interYZBModule + interModuleInfo.interYZYTBModule + interModuleInfo.interYZKTBModule + interModuleInfo.interYZLTModule +
            interModuleInfo.interZMModule +
            interModuleInfo.interPoleModule +
            interModuleInfo.interHJDModule + interModuleInfo.interGirderModule + interModuleInfo.interTWallModule +
            interModuleInfo.interMTJModule + interModuleInfo.interDLJCModule +
            interModuleInfo.interJSJModule +
            interModuleInfo.interJCLModule +
            interModuleInfo.interTXJCModule +
            interModuleInfo.interBoardModule + interModuleInfo.interStairsModule +
            interModuleInfo.interSBJCModule +
            interModuleInfo.interStairsLandingModule +
            interModuleInfo.interYPModule +
            interModuleInfo.interTYTGModule +
            interModuleInfo.interYXModule +
            interModuleInfo.interLJYModule)

        End If
    End If
    '检查该构件是否含有模板面
    GetDedectionsCheckContent(listSideFace, colInterSide, MemoryProperDataClass.CurType, countItem, calcResult)
    ' Both checks run on every path, including non-arc midlines and girders whose result was not
    ' written. GetSideFaceCheckContent receives the IsGetZA and IsGetYP flags together with
    ' lowestFace and dtFace.
    GetSideFaceCheckContent(IsGetZA, IsGetYP, lowestFace, dtFace, calcResult)
End Sub
    '通过多边形模式获取顶部面积，并获取主梁的减去模板的各种顶部面积
    Private Sub CalcPolygonTopArea(ByVal girderAreaGraphy As GraphicsBlock, ByVal IsAnGirder As Boolean,
                                   ByVal arrRule As ArrayList,
                                   ByRef calcResult As CptLib.CalcResult, countItem As String)
        '定义相交构件集合
        Dim colInterPole As Collection = Nothing
        ' colInterPole and colInterGirder stay Nothing unless their rule is present, and are
        ' passed to the top-area helpers as they are. Crossing girders here come from colGirder,
        ' not from the cross-girder pair used for formwork.
        Dim colInterGirder As Collection = Nothing
        '使用求交集的方法获取扣减面积
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '相交构件集合赋值
            If arrRule.Contains(ModelingModule_one_strings.getString(4652)) Then '与构造柱相交
                colInterPole = colKQZ
            End If
            If arrRule.Contains(ModelingModule_one_strings.getString(4702)) Then   '与交叉梁相交
                colInterGirder = colGirder
            End If
        End If
        ' girderAreaWidth holds the full area of the graphics block and is the starting value
        ' before deductions.
        Dim girderAreaWidth As Double = girderAreaGraphy.CalcArea()
        'get pole area
        Dim colInterPole_tiz As Collection = Nothing
        ' colInterPole_tiz starts as Nothing and is given to the pole step first and then to the
        ' cross-girder step, in that order.
        Dim GirderTopPoleArea As Double = CalcPolygonGirderTopPoleArea(
             curEle, girderAreaGraphy, colInterPole, colInterPole_tiz
            )
        '交叉梁顶部面积
        Dim CrossGirderTopAearea As Double = CalcPolygonGirderTopPoleGirder(
            curEle,
            girderAreaGraphy, colInterGirder,
            colInterPole_tiz
        )
        ' For IsAnGirder nothing is written. Otherwise, for example, a block area of 600,000 with
        ' a pole area of 40,000 and a cross-girder area of 60,000 gives 0.6 − 0.04 − 0.06 = 0.5.
        If Not IsAnGirder Then
            calcResult.formula = ModelingModule_one_strings.getString(4952) & CTDbl(girderAreaWidth / 1000.0 / 1000.0) &
                ModelingModule_one_strings.getString(7742) & CTDbl(GirderTopPoleArea / 1000.0 / 1000.0) &
                ModelingModule_one_strings.getString(7834) & CTDbl(CrossGirderTopAearea / 1000.0 / 1000.0)
            calcResult.result = girderAreaWidth / 1000.0 / 1000.0 - GirderTopPoleArea / 1000.0 / 1000.0 - CrossGirderTopAearea / 1000.0 / 1000.0
        End If
    End Sub
End Class
