' Computes decoration (finish) areas for beam-like elements and skirting-line lengths for quantity
' takeoff, writing a formula text and a numeric result into calcResult. Each area method reads
' rule names from arrRule to choose which shared deduction collections (pillars, walls, girders)
' and which stair area apply. It then calls CalcPoleWallGirderArea once per visible face, letting
' s1, s2, s3 and colDedection collect across those calls. Only then does it build the result from
' the millimetre inputs in square metres. Every method ends by passing the collected deduction ids
' to GetDedectionsCheckContent for curEle.
Option Strict Off
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.Math
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports CADLib
Imports CADLib.SolidTran
Imports CADLib.SolidTran.Utility
Imports CPTCalc.CommandClass
Imports ElevationLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' 计算顶部&底边的阴角计算
    ''' </summary>
    Private Sub CalcLcTopBottomArea1(ByVal girderElem As Element,
                                ByVal girderLineGraphy1 As GraphicsBlock, ByVal girderAreaGraphy As GraphicsBlock, ByVal len As Double, ByVal girderHeight As Double,
                                ByVal girderWidth As Double, ByVal xs As Double, ByVal isRect As Boolean,
                                ByVal arrRule As ArrayList, ByVal stairArea As Double, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' stAreaS stays 0 unless the 楼梯踏步 rule is present; stairArea is expected in mm², like the
        ' s1 to s3 totals.
        Dim stAreaS As Double = 0 '构建在梁上的楼梯面积（单位:平方毫米）
        Dim colPoleK As Collection = Nothing '构造柱
        Dim colPoleQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colPole1 As Collection = Nothing
        Dim colWallT As Collection = Nothing
        Dim colWallQ As Collection = Nothing
        Dim colWall As Collection = Nothing '墙
        Dim colGir As Collection = Nothing
        Dim colDedection As New Collection
        ' With arrRule Nothing or empty, every deduction collection stays Nothing and stAreaS
        ' stays 0, so only the gross area reaches the result.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("构造柱") Then
                colPoleK = colKPole
            End If
            ' The 墙垛(附墙柱) rule feeds two sources, colQPole here and colQwall further down, so it
            ' deducts from both the pillar and the wall sets.
            If arrRule.Contains("墙垛(附墙柱)") Then '墙垛(附墙柱)
                colPoleQ = colQPole
            End If
            If arrRule.Contains("柱-构造柱") Then
                colPoleG = colGPole
            End If
            ' The three pillar sources are merged in two steps: K with Q into colPole1, then that
            ' with G into colPole. Only colPole is handed to CalcPoleWallGirderArea.
            Call AddTwoCollection(colPoleK, colPoleQ, colPole1)
            Call AddTwoCollection(colPole1, colPoleG, colPole)
            If arrRule.Contains("墙-砌体墙") Then
                colWallT = colTwall
            End If
            If arrRule.Contains("墙垛(附墙柱)") Then
                colWallQ = colQwall
            End If
            Call AddTwoCollection(colWallT, colWallQ, colWall)
            ' The 柱-钢筋混凝土柱 rule selects the colGirder field, which is passed as the third
            ' deduction source.
            If arrRule.Contains("柱-钢筋混凝土柱") Then
                colGir = colGirder
            End If
            If arrRule.Contains("楼梯踏步") Then
                '扣减-楼梯踏步  但是不包括精度凸线 但是要考虑立面方向是斜的
                stAreaS = stairArea
            End If
        End If

        Dim s1 As Double = 0 '需要减去的面积
        Dim s2 As Double = 0
        Dim s3 As Double = 0
        ' s1, s2, s3 and colDedection are shared by all three calls. Deductions found on the line
        ' face and on the area block, under both values of the Boolean flag, therefore land in one
        ' total.
        Call CalcPoleWallGirderArea(girderElem, girderLineGraphy1, colPole, colWall, colGir, s1, s2, s3, colDedection)
        Call CalcPoleWallGirderArea(girderElem, girderAreaGraphy, True, colPole, colWall, colGir, s1, s2, s3, colDedection)
        Call CalcPoleWallGirderArea(girderElem, girderAreaGraphy, False, colPole, colWall, colGir, s1, s2, s3, colDedection)
        ' Worked example: len 6000, height 500, width 200, xs 1 and s1 200000 with the rest 0 give
        ' 6000*(500+400)/1e6*1 - 0.2 = 5.2 m².
        If isRect Then '算式 = 梁长度*(梁高+2倍梁宽)*系数(梁的根数)
            calcResult.formula = "L" & ColonSymbol & CTDbl(len / 1000) & ClipSymbol5 & girderHeight / 1000 & "+2×" & CTDbl(girderWidth / 1000) & ClipSymbol5 & CTDbl(xs) & "-" & CTDbl(s1 / 1000 / 1000) & "-" & CTDbl(s2 / 1000 / 1000) & "-" & CTDbl(s3 / 1000 / 1000) & "-" & CTDbl(stAreaS / 1000 / 1000)
            ' Deductions and stair area are subtracted once from the product, after the xs
            ' multiplication. Each /1000/1000 pair turns mm² into m².
            calcResult.result = len * (girderHeight + girderWidth * 2) / 1000 / 1000 * xs - (s1 + s2 + s3 + stAreaS) / 1000 / 1000
        Else
            ' For a non-rectangular section no area is computed and the result is 0, but the
            ' deduction ids gathered above are still reported below.
            calcResult.formula = ""
            calcResult.result = 0
        End If
        ' Check content is built for the class field curEle, not the girderElem parameter, using
        ' the ids collected in colDedection.
        Call GetDedectionsCheckContent(curEle, colDedection, MemoryProperDataClass.CurType, countItem, calcResult)

    End Sub
    ''' <summary>
    ''' 计算面积(有两个可见的面)
    ''' </summary>
    Private Sub CalcLcArea2(ByVal girderElem As Element,
                                ByVal girderLineGraphy1 As GraphicsBlock, ByVal girderLineGraphy2 As GraphicsBlock, ByVal len As Double, ByVal GirderHeight As Double,
                                ByVal xs As Double, ByVal isRect As Boolean,
                                ByVal arrRule As ArrayList, ByVal stairArea As Double, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Rule selection below matches CalcLcTopBottomArea1: the same rule names map to the same
        ' class-level collections.
        Dim stAreaS As Double = 0 '构建在梁上的楼梯面积（单位:平方毫米）
        Dim colPoleK As Collection = Nothing '构造柱
        Dim colPoleQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colPole1 As Collection = Nothing
        Dim colWallT As Collection = Nothing
        Dim colWallQ As Collection = Nothing
        Dim colWall As Collection = Nothing '墙
        Dim colGir As Collection = Nothing
        Dim colDedection As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("构造柱") Then
                colPoleK = colKPole
            End If
            If arrRule.Contains("墙垛(附墙柱)") Then '墙垛(附墙柱)
                colPoleQ = colQPole
            End If
            If arrRule.Contains("柱-构造柱") Then
                colPoleG = colGPole
            End If
            Call AddTwoCollection(colPoleK, colPoleQ, colPole1)
            Call AddTwoCollection(colPole1, colPoleG, colPole)
            If arrRule.Contains("墙-砌体墙") Then
                colWallT = colTwall
            End If
            If arrRule.Contains("墙垛(附墙柱)") Then
                colWallQ = colQwall
            End If
            Call AddTwoCollection(colWallT, colWallQ, colWall)
            If arrRule.Contains("柱-钢筋混凝土柱") Then
                colGir = colGirder
            End If
            If arrRule.Contains("楼梯踏步") Then
                '扣减-楼梯踏步  但是不包括精度凸线 但是要考虑立面方向是斜的
                stAreaS = stairArea
            End If
        End If

        Dim s1 As Double = 0 '需要减去的面积
        Dim s2 As Double = 0
        Dim s3 As Double = 0
        ' Only the two side faces, each given as a line block, are searched for deductions. No
        ' area-block call is made, so no horizontal face contributes.
        Call CalcPoleWallGirderArea(girderElem, girderLineGraphy1, colPole, colWall, colGir, s1, s2, s3, colDedection)
        Call CalcPoleWallGirderArea(girderElem, girderLineGraphy2, colPole, colWall, colGir, s1, s2, s3, colDedection)
        If isRect Then
            calcResult.formula = "L" & ColonSymbol & CTDbl(len / 1000) & ClipSymbol1 & GirderHeight / 1000 & ClipSymbol6 & CTDbl(xs) & "-" & CTDbl(s1 / 1000 / 1000) & "-" & CTDbl(s2 / 1000 / 1000) & "-" & CTDbl(s3 / 1000 / 1000) & "-" & CTDbl(stAreaS / 1000 / 1000)
            ' Two faces of height GirderHeight: len 6000, height 500 and xs 2 give
            ' 6000*500*2/1e6*2 = 12 m² before the deductions are subtracted.
            calcResult.result = len * GirderHeight * 2 / 1000 / 1000 * xs - (s1 + s2 + s3 + stAreaS) / 1000 / 1000
        Else
            ' Non-rectangular sections yield an empty formula and 0, as in the other beam-face
            ' methods.
            calcResult.formula = ""
            calcResult.result = 0
        End If
        Call GetDedectionsCheckContent(curEle, colDedection, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算面积(三个可见的面)
    ''' </summary>
    Private Sub CalcLcTopArea2(ByVal girderElem As Element,
                              ByVal girderLineGraphy1 As GraphicsBlock, ByVal girderLineGraphy2 As GraphicsBlock, ByVal girderAreaGraphy As GraphicsBlock, ByVal len As Double, ByVal GirderHeight As Double, ByVal GirderWidth As Double,
                              ByVal xs As Double, ByVal isRect As Boolean,
                              ByVal arrRule As ArrayList, ByVal stairArea As Double, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Same rule handling as the other beam-face methods; only the set of faces searched and
        ' the perimeter term differ.
        Dim stAreaS As Double = 0 '构建在梁上的楼梯面积（单位:平方毫米）
        Dim colPoleK As Collection = Nothing '构造柱
        Dim colPoleQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colPole1 As Collection = Nothing
        Dim colWallT As Collection = Nothing
        Dim colWallQ As Collection = Nothing
        Dim colWall As Collection = Nothing '墙
        Dim colGir As Collection = Nothing
        Dim colDedection As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("构造柱") Then
                colPoleK = colKPole
            End If
            If arrRule.Contains("墙垛(附墙柱)") Then '墙垛(附墙柱)
                colPoleQ = colQPole
            End If
            If arrRule.Contains("柱-构造柱") Then
                colPoleG = colGPole
            End If
            Call AddTwoCollection(colPoleK, colPoleQ, colPole1)
            Call AddTwoCollection(colPole1, colPoleG, colPole)
            If arrRule.Contains("墙-砌体墙") Then
                colWallT = colTwall
            End If
            If arrRule.Contains("墙垛(附墙柱)") Then
                colWallQ = colQwall
            End If
            Call AddTwoCollection(colWallT, colWallQ, colWall)
            If arrRule.Contains("柱-钢筋混凝土柱") Then
                colGir = colGirder
            End If
            If arrRule.Contains("楼梯踏步") Then
                '扣减-楼梯踏步  但是不包括精度凸线 但是要考虑立面方向是斜的
                stAreaS = stairArea
            End If
        End If

        Dim s1 As Double = 0 '需要减去的面积
        Dim s2 As Double = 0
        Dim s3 As Double = 0
        ' Two side line blocks plus the area block with the flag True only, matching two vertical
        ' faces and one horizontal face.
        Call CalcPoleWallGirderArea(girderElem, girderLineGraphy1, colPole, colWall, colGir, s1, s2, s3, colDedection)
        Call CalcPoleWallGirderArea(girderElem, girderLineGraphy2, colPole, colWall, colGir, s1, s2, s3, colDedection)
        Call CalcPoleWallGirderArea(girderElem, girderAreaGraphy, True, colPole, colWall, colGir, s1, s2, s3, colDedection)
        If isRect Then
            calcResult.formula = "L" & ColonSymbol & CTDbl(len / 1000) & ClipSymbol5 & GirderHeight / 1000 & "+" & CTDbl(GirderWidth / 1000) & ClipSymbol6 & CTDbl(xs) & "-" & CTDbl(s1 / 1000 / 1000) & "-" & CTDbl(s2 / 1000 / 1000) & "-" & CTDbl(s3 / 1000 / 1000) & "-" & CTDbl(stAreaS / 1000 / 1000)
            ' len 6000, height 500, width 200, xs 1: 6000*(1000+200)/1e6 = 7.2 m², minus
            ' (s1+s2+s3+stAreaS)/1e6.
            calcResult.result = len * (GirderHeight * 2 + GirderWidth) / 1000 / 1000 * xs - (s1 + s2 + s3 + stAreaS) / 1000 / 1000
        Else
            calcResult.formula = ""
            calcResult.result = 0
        End If
        Call GetDedectionsCheckContent(curEle, colDedection, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算顶部&底边的阴角计算
    ''' </summary>
    Private Sub CalcLcTopBottomArea2(ByVal girderElem As Element, ByVal girderLineGraphy1 As GraphicsBlock, ByVal girderLineGraphy2 As GraphicsBlock, ByVal girderAreaGraphy As GraphicsBlock, ByVal len As Double, ByVal GirderHeight As Double, ByVal GirderWidth As Double,
                                ByVal xs As Double, ByVal isRect As Boolean,
                                ByVal arrRule As ArrayList, ByVal stairArea As Double, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        ' Same rule handling as above; this variant counts all four faces of the section.
        Dim stAreaS As Double = 0 '构建在梁上的楼梯面积（单位:平方毫米）
        Dim colPoleK As Collection = Nothing '构造柱
        Dim colPoleQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colPole1 As Collection = Nothing
        Dim colWallT As Collection = Nothing
        Dim colWallQ As Collection = Nothing
        Dim colWall As Collection = Nothing '墙
        Dim colGir As Collection = Nothing
        Dim colDedection As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("构造柱") Then
                colPoleK = colKPole
            End If
            If arrRule.Contains("墙垛(附墙柱)") Then '墙垛(附墙柱)
                colPoleQ = colQPole
            End If
            If arrRule.Contains("柱-构造柱") Then
                colPoleG = colGPole
            End If
            Call AddTwoCollection(colPoleK, colPoleQ, colPole1)
            Call AddTwoCollection(colPole1, colPoleG, colPole)
            If arrRule.Contains("墙-砌体墙") Then
                colWallT = colTwall
            End If
            If arrRule.Contains("墙垛(附墙柱)") Then
                colWallQ = colQwall
            End If
            Call AddTwoCollection(colWallT, colWallQ, colWall)
            If arrRule.Contains("柱-钢筋混凝土柱") Then
                colGir = colGirder
            End If
            If arrRule.Contains("楼梯踏步") Then
                '扣减-楼梯踏步  但是不包括精度凸线 但是要考虑立面方向是斜的
                stAreaS = stairArea
            End If
        End If

        Dim s1 As Double = 0 '需要减去的面积
        Dim s2 As Double = 0
        Dim s3 As Double = 0
        ' All four faces are searched: both line blocks, and the area block under both flag
        ' values.
        Call CalcPoleWallGirderArea(girderElem, girderLineGraphy1, colPole, colWall, colGir, s1, s2, s3, colDedection)
        Call CalcPoleWallGirderArea(girderElem, girderLineGraphy2, colPole, colWall, colGir, s1, s2, s3, colDedection)
        Call CalcPoleWallGirderArea(girderElem, girderAreaGraphy, True, colPole, colWall, colGir, s1, s2, s3, colDedection)
        Call CalcPoleWallGirderArea(girderElem, girderAreaGraphy, False, colPole, colWall, colGir, s1, s2, s3, colDedection)
        If isRect Then
            calcResult.formula = "L" & ColonSymbol & CTDbl(len / 1000) & ClipSymbol1 & GirderHeight / 1000 & "+" & CTDbl(GirderWidth / 1000) & ClipSymbol5 & CTDbl(xs) & "-" & CTDbl(s1 / 1000 / 1000) & "-" & CTDbl(s2 / 1000 / 1000) & "-" & CTDbl(s3 / 1000 / 1000) & "-" & CTDbl(stAreaS / 1000 / 1000)
            ' The full perimeter times the length: len 6000, height 500, width 200, xs 1 give
            ' 6000*(1000+400)/1e6 = 8.4 m².
            calcResult.result = len * (GirderHeight * 2 + GirderWidth * 2) / 1000 / 1000 * xs - (s1 + s2 + s3 + stAreaS) / 1000 / 1000
        Else
            calcResult.formula = ""
            calcResult.result = 0
        End If
        Call GetDedectionsCheckContent(curEle, colDedection, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' 计算面积或者勒脚   
    ''' </summary>
    Private Sub CalcLcAndFlArea(ByVal glist As List(Of Element), ByVal girderLineGraphy1 As GraphicsBlock,
                            ByVal len As Double, ByVal decorateHeight As Double, ByVal polygonLCArea As Double, ByVal xs As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal stairArea As Double, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim stAreaS As Double = 0 '构建在梁上的楼梯面积（单位:平方毫米）
        Dim colPoleK As Collection = Nothing '构造柱
        Dim colPoleQ As Collection = Nothing
        Dim colPoleG As Collection = Nothing
        Dim colPole As Collection = Nothing
        Dim colPole1 As Collection = Nothing
        Dim colWallT As Collection = Nothing
        Dim colWallQ As Collection = Nothing
        Dim colWall As Collection = Nothing '墙
        Dim colGir As Collection = Nothing
        Dim colDedection As New Collection
        ' Set only by the 踢脚 rule; it decides whether the height comes from the decorateHeight
        ' argument or from the element elevations below.
        Dim bFetchFlElev As Boolean = False

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("构造柱") Then
                colPoleK = colKPole
            End If
            If arrRule.Contains("墙垛(附墙柱)") Then '墙垛(附墙柱)
                colPoleQ = colQPole
            End If
            If arrRule.Contains("柱-构造柱") Then
                colPoleG = colGPole
            End If
            Call AddTwoCollection(colPoleK, colPoleQ, colPole1)
            Call AddTwoCollection(colPole1, colPoleG, colPole)
            If arrRule.Contains("墙-砌体墙") Then
                colWallT = colTwall
            End If
            If arrRule.Contains("墙垛(附墙柱)") Then
                colWallQ = colQwall
            End If
            Call AddTwoCollection(colWallT, colWallQ, colWall)
            If arrRule.Contains("柱-钢筋混凝土柱") Then
                colGir = colGirder
            End If
            If arrRule.Contains("楼梯踏步") Then
                '扣减-楼梯踏步  但是不包括精度凸线 但是要考虑立面方向是斜的
                stAreaS = stairArea
            End If
            If arrRule.Contains("踢脚") Then
                bFetchFlElev = True
            End If
        End If

        Dim s1 As Double = 0 '需要减去的面积
        Dim s2 As Double = 0
        Dim s3 As Double = 0
        Dim elevation As Double = 0
        Dim decorateBtm As Double = 0
        ' elevation and decorateBtm receive the top and bottom of curEle. They go to
        ' CalcPoleWallGirderArea whether or not the 踢脚 rule later widens them.
        Call MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, curEle, elevation, decorateBtm)
        Dim judge As New Judgement
        If (bFetchFlElev) Then
            ' Related elements are looked up in colFL against curEle and CurGraphy. Only those
            ' that judge.IsFL accepts can widen the range.
            Dim relaLst As List(Of Element) = GetRelationGirder(PubModule.m_doc, colFL, curEle, CurGraphy)
            If (Not relaLst Is Nothing) Then
                For Each ele As Element In relaLst
                    If (judge.IsFL(PubModule.m_doc, ele)) Then
                        Dim fltop As Double = 0
                        Dim flBtm As Double = 0
                        Call MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, ele, fltop, flBtm)
                        ' The range only grows: the top becomes the larger of the two tops and the
                        ' bottom the smaller bottom. Example: curEle at 0..1200 and an FL at
                        ' -50..150 give 1200 and -50.
                        elevation = Math.Max(elevation, fltop)
                        decorateBtm = Math.Min(decorateBtm, flBtm)
                    End If
                Next
            End If
            ' With the rule on, decorateHeight is replaced even when relaLst is Nothing, in which
            ' case curEle's own range is used. In the example, 1200 - (-50) = 1250.
            decorateHeight = elevation - decorateBtm
        End If
        ' This overload takes the element list and the elevation range rather than a single
        ' element and a face flag.
        Call CalcPoleWallGirderArea(glist, elevation, decorateBtm, girderLineGraphy1, colPole, colWall, colGir, s1, s2, s3, colDedection)
        If isRect Then
            calcResult.formula = "L" & ColonSymbol & CTDbl(len / 1000) & ClipSymbol5 & decorateHeight / 1000 & ClipSymbol6 & CTDbl(xs) & "-" & CTDbl(s1 / 1000 / 1000) & "-" & CTDbl(s2 / 1000 / 1000) & "-" & CTDbl(s3 / 1000 / 1000) & "-" & CTDbl(stAreaS / 1000 / 1000)
            ' len 4000, decorateHeight 1250, xs 1 give 4000*1250/1e6 = 5 m² before deductions.
            calcResult.result = (len * decorateHeight / 1000 / 1000 * xs - (s1 + s2 + s3 + stAreaS) / 1000 / 1000)
        Else
            ' For a non-rectangular outline, polygonLCArea is used without a /1e6 conversion, and
            ' only the stair area is subtracted from it.
            calcResult.formula = "面积" & ColonSymbol & CTDbl(polygonLCArea) & "-" & CTDbl(stAreaS / 1000 / 1000)
            calcResult.result = polygonLCArea - stAreaS / 1000 / 1000
        End If
        Call GetDedectionsCheckContent(curEle, colDedection, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Produces a length in metres, not an area. Door-opening widths are subtracted and pillar-side
    ''' lengths added, each only when its rule is present.
    ''' </summary>
    Private Sub CalcTjxLen(ByVal len As Double, ByVal isRect As Boolean, ByVal arrRule As ArrayList, ByVal DoorWidth As Double, ByVal PolePartLen As Double, ByVal QM3DCheckIdClass As QM3DCheckIdClass, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim stDW As Double = 0 '洞宽
        Dim stSC As Double = 0 '搜槽-宽
        Dim colDedection As New Collection
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then

            If arrRule.Contains("门窗洞") Then
                stDW = DoorWidth
                ' Ids are keyed by their string form; the Contains check avoids the exception a VB
                ' Collection raises when a key is added twice.
                For Each id As Integer In QM3DCheckIdClass.colMCD
                    If Not colDedection.Contains(CStr(id)) Then
                        Call colDedection.Add(id, id.ToString)
                    End If
                Next
            End If

            If arrRule.Contains("柱侧面") Then
                stSC = PolePartLen
                ' Pillar-side ids join the same keyed collection, so an id already added for a
                ' door opening is not added again.
                For Each id As Integer In QM3DCheckIdClass.colPoleSide
                    If Not colDedection.Contains(CStr(id)) Then
                        Call colDedection.Add(id, id.ToString)
                    End If
                Next
            End If
        End If

        If isRect Then
            ' Example: len 5000, PolePartLen 240, DoorWidth 900 give (5000+240-900)/1000 = 4.34 m.
            calcResult.formula = "L" & ColonSymbol & CTDbl(len / 1000) & ClipSymbol1 & CTDbl(stSC / 1000) & "-" & CTDbl(stDW / 1000)
            calcResult.result = (len + stSC - stDW) / 1000
        Else
            ' For a non-rectangular section, the curve length of curEle's LocationCurve is
            ' preferred over len, and no door or pillar adjustment applies.
            If Not curEle.Location Is Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                ' Revit reports curve length in feet, and ×304.8 converts it to mm: a 10 ft curve
                ' gives 3048 mm and a result of 3.048.
                Dim dimLen3 As Double = (CType(curEle.Location, LocationCurve).Curve.Length * 304.8)
                calcResult.formula = CTDbl(dimLen3 / 1000)
                calcResult.result = (dimLen3 / 1000)
            Else
                ' Fallback when curEle has no LocationCurve: len is used as given, converted from
                ' mm to m.
                calcResult.formula = CTDbl(len / 1000)
                calcResult.result = (len / 1000)
            End If
        End If
        ' Ids are reported even when the section is not rectangular and stDW and stSC were not
        ' applied.
        Call GetDedectionsCheckContent(curEle, colDedection, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


End Class
