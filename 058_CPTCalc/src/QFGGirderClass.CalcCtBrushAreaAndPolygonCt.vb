' Computes the quantities for the current element (`curEle`): a brush area along a sill, and the
' volume, area and brush area of a polygon solid. Each routine first reads `arrRule` to decide
' which of the class's deduction collections (poles, walls, girders, boards, `colCT`, `colMCD`)
' take part. It then hands them to measuring helpers, and writes a readable formula plus a numeric
' result into the `ByRef calcResult`. Lengths come in millimetres and are divided by 1000 per
' dimension to give metres, m² or m³. Finally each routine drops faces already present in
' `dtFaces` and passes the rest, with the collected intersection list, to
' `GetDedectionsCheckContent`, which therefore must run last.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.Creation

Imports ElevationLib.TJElevationCommon
Imports CptLib

Imports ElevationLib
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraEditors
Imports CPTCalc.ThreeDCalculation
Imports CPTCalc.RegularCalculation
Imports CPTCalc.CalcArea
Imports CPTCalc.CalcVol
Imports Dbldbl = System.Double

Partial Public Class QFGGirderClass
    Inherits BaseGraphy


    ''' <summary>
    ''' CT 计算刷漆面积
    ''' </summary>
    ''' <param name="colBrushFace">Brush face.</param>
    ''' <param name="dtFaces">所有的DT面</param>
    ''' <param name="length">Length.</param>
    ''' <param name="calcResult">Result.</param>
    Private Sub CalcCtBrushArea(ByVal colBrushFace As Collection, dtFaces As Collection, ByVal length As Double, windowsillWidth As Dbldbl, windowsillHeight As Dbldbl, wallWidth As Dbldbl, hostWall As Element, arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)


        ' The same `colXModule` instance goes to every measuring helper below and finally to
        ' `GetDedectionsCheckContent`, so whatever the helpers record in it reaches the check
        ' content.
        Dim colXModule As New Collection()

        ' These three totals start at zero and are only filled by the crossing helpers; whatever
        ' they hold afterwards is subtracted from the result as mm², divided by 1,000,000.
        Dim interPoleModule As Double = 0
        Dim interGirderModule As Double = 0
        Dim interCTModule As Double = 0
        ' `colSubGL` and `colSillGL` are never assigned here; they start as `Nothing` and are only
        ' handed to `GetWindowsillCrossGirderModule` and `SubEndGirder`.
        Dim colSubGL As Collection = Nothing
        Dim colSillGL As Collection = Nothing
        Dim colAllCT As Collection = Nothing


        Dim strWindowsillDwgName As String = ""
        Dim strCTDwgName As String = ""
        Dim colKPole As Collection = Nothing
        Dim colQPole As Collection = Nothing
        Dim colGPole As Collection = Nothing
        Dim colAllPole As Collection = Nothing
        Dim colTwall As Collection = Nothing
        Dim colQWall As Collection = Nothing
        Dim colAllTWall As Collection = Nothing
        Dim colGL As Collection = Nothing
        Dim colQL As Collection = Nothing
        Dim colFL As Collection = Nothing
        Dim colAllQFG1 As Collection = Nothing
        Dim colGirder As Collection = Nothing
        Dim colAllBoard As Collection = Nothing
        Dim colAllQFG As Collection = Nothing
        Dim colCT As Collection = Nothing
        Dim colMCD As Collection = Nothing
        Dim colQLGL As Collection = Nothing

        ' Set only by rule `enumCT.Modify(15)`; it decides whether the DT area is measured and
        ' added back into the result.
        Dim bIsDeduceM As Boolean = False

        ' With no rules (`Nothing` or empty list) every collection stays `Nothing` and
        ' `bIsDeduceM` stays `False`, so the helpers below run with `Nothing` inputs and no DT
        ' area is added.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ''获取P柱
            If arrRule.Contains(enumPole.Modify(16)) Then
                ' Each pole kind is taken from the class field only when its rule is present;
                ' otherwise the local stays `Nothing` and is simply absent from the merge.
                colKPole = Me.colKPole
            End If
            If arrRule.Contains(enumPole.Modify(18)) Then
                colQPole = Me.colQPole
            End If
            If arrRule.Contains(enumPole.Modify(13)) Then
                colGPole = Me.colGPole
            End If
            ' Two chained merges: K and Q poles go into `colAllPole`, then that plus G poles go
            ' into `colAllTWall`, which is what `GetPoleLength` and `SubEndGirder` later receive.
            AddTwoCollection(colKPole, colQPole, colAllPole)
            AddTwoCollection(colAllPole, colGPole, colAllTWall)

            '获取三面墙
            If arrRule.Contains(enumWall.Modify(4)) Then
                ' Three-sided walls are kept separate as well as merged, because `colTwall` alone
                ' is passed to `GetTwallLength` and `GetGirderDTAreaByEntity`.
                colTwall = Me.colTwall
            End If
            '获取飘窗墙
            If arrRule.Contains(enumQuoin.Modify(4)) Then
                colQWall = Me.colQWall
            End If
            AddTwoCollection(colTwall, colQWall, colAllQFG1)
            '获取梁
            If arrRule.Contains(enumGirder.Modify(4)) Then
                colGirder = Me.colGirder
            End If
            'Q 窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(7)) Then
                colQL = Me.colQL
            End If
            '窗台板的 F
            If arrRule.Contains(enumPouchingleCast.Modify(14)) Then
                colFL = Me.colFL
            End If
            ' Q and F boards merge first, then G is added at the next merge, giving `colAllQFG`
            ' for the DT area call.
            AddTwoCollection(colQL, colFL, colAllBoard)
            '窗台板的G
            If arrRule.Contains(enumPouchingleCast.Modify(8)) Then
                colGL = Me.colGL
            End If
            AddTwoCollection(colAllBoard, colGL, colAllQFG)
            ' Unlike the merge above, this one reads `Me.colGL` directly, so it does not depend on
            ' the G board rule.
            AddTwoCollection(colQL, Me.colGL, colQLGL)

            'CT 获取粗砖
            If arrRule.Contains(enumCT.Modify(0)) Then
                ' `colCT` is later aliased as `colAllCT` and given to the windowsill crossing
                ' helper, and also used for the DT area.
                colCT = Me.colCT
            End If
            '抹灰层的M
            If arrRule.Contains(enumCD.Modify(0)) Then
                ' `colMCD` is only non-`Nothing` when the plaster-layer rule is present; it feeds
                ' both `GetCrossGirderModule` and the DT area.
                colMCD = Me.colMCD
            End If
            '是否扣除M
            If arrRule.Contains(enumCT.Modify(15)) Then
                bIsDeduceM = True
            End If
        End If

        ' `colAllWBK` and `colAllZZ` are passed to the pole and wall length helpers first and
        ' merged into `colAllAll` only afterwards, so those two calls must stay before the merge.
        Dim colAllWBK As Collection = Nothing
        Dim colAllZZ As Collection = Nothing
        Dim colAllAll As Collection = Nothing

        '获取粗砖与柱子相交模数  
        GetPoleLength(colAllTWall, colAllWBK, colXModule, True)
        '获取粗砖与三面墙相交模数
        GetTwallLength(colTwall, colAllWBK, colAllZZ, colXModule)
        ' `colAllAll` is built from what the two helpers above left behind; it is then used by
        ' `GetCrossGirderModule` and the DT area call.
        AddTwoCollection(colAllWBK, colAllZZ, colAllAll)

        '添加所有的C,用于获取与dt相交的面积
        colAllCT = colCT
        '获取粗砖与窗台板 门套板 立柱垂直相交模数
        GetCrossGirderModule(curEle, 1, True, True, False, Nothing, Nothing, Nothing, Nothing, colMCD, Nothing, Nothing, Nothing, colAllAll, Nothing, interPoleModule, 0, strCTDwgName, colXModule, "")

        '获取窗台板与窗台线的 垂直相交的模数
        GetWindowsillCrossGirderModule(Me.curEle, hostWall, 1, True, True, Nothing, Nothing, colSillGL, colAllCT, Nothing, Nothing, interPoleModule, interGirderModule, interCTModule, strWindowsillDwgName)

        '减去的粗砖的端头  
        Dim reduceStartWidth As Double = 0
        ' The start and end widths are given to `SubEndGirder` and then cut off both ends of
        ' `length`; e.g. length 1200 with ends 100 and 50 leaves 1050 mm.
        Dim reduceEndWidth As Double = 0
        '获取端头清单
        SubEndGirder(Me.curEle, colSubGL, colSillGL, colAllTWall, colGirder, reduceStartWidth, reduceEndWidth, colXModule)

        ' Stays 0 unless M deduction is on, so without that rule nothing is added back.
        Dim DTInnerAreaByEntity As Double = 0
        If bIsDeduceM Then
            ' `allObj` starts empty and is given to `GetNeedCalcDTLines` before the area call, so
            ' that call runs on whatever `GetNeedCalcDTLines` left in it.
            Dim allObj As New Collection
            Dim colDT = allObj.OfType(Of Element)()
            ' Mid-lines of the wall sides for `curEle` (second argument `False`) are fetched first
            ' because the DT area call measures against them.
            Dim lines() As CadLib.GraphicsBlock = GetWallSideNotParallelMidLine(Me.curEle, False)
            GetNeedCalcDTLines(Me.curEle, Me.colGirder, allObj)
            DTInnerAreaByEntity = GetGirderDTAreaByEntity(Me.curEle, 1, lines, colGirder, colAllQFG, colCT, colMCD, Nothing, Me.colQWall, colAllAll, allObj, colXModule, colTwall)

        End If
        ' Formula and result are written only when the sill is wider than the wall; e.g. sill 240
        ' with wall 240 skips this block and `calcResult` keeps the values it came in with.
        If windowsillWidth - wallWidth > 0 Then
            ' Labels `enumGCT.Modify(0)` to `Modify(6)` alternate with each figure in metres, or
            ' m² for the DT area, and the two drawing names are appended as strings.
            calcResult.formula = enumGCT.Modify(0) & CTDbl(length / 1000) & enumGCT.Modify(1) & CTDbl(reduceStartWidth / 1000) & enumGCT.Modify(2) & CTDbl(reduceEndWidth / 1000) & enumGCT.Modify(3) & CTDbl(windowsillWidth / 1000) & enumGCT.Modify(4) & CTDbl(windowsillHeight / 1000) & enumGCT.Modify(5) & strWindowsillDwgName & strCTDwgName & enumGCT.Modify(6) & CTDbl(DTInnerAreaByEntity / 1000 / 1000)
            ' All lengths are in mm. Example: length 1200 with no trimmed ends, sill width 300 and sill height 100
            ' give 1200 × (300 + 100) × 2 / 1e6 = 0.96 m². The crossing totals are subtracted
            ' and the DT area is added back, both converted from mm².
            calcResult.result = ((length - reduceStartWidth - reduceEndWidth) * (windowsillWidth + windowsillHeight) * 2 / 1000) / 1000 - (interPoleModule + interGirderModule + interCTModule) / 1000 / 1000 + DTInnerAreaByEntity / 1000 / 1000
        End If

        '把已经绘制的面去除
        Dim BrushFace As New FaceArray
        ' Faces in `colBrushFace` that also appear in `dtFaces` are left out; when `dtFaces` is
        ' `Nothing` or empty every face is kept, in the original order.
        For Each curFace As Autodesk.Revit.DB.Face In colBrushFace
            Dim isExist As Boolean = False
            If Not dtFaces Is Nothing AndAlso dtFaces.Count <> 0 Then
                '排除已经绘制的面
                For Each chaFace As Autodesk.Revit.DB.Face In dtFaces
                    ' The match uses the `=` operator of the Revit `Face` type, and the inner loop
                    ' stops at the first match.
                    If chaFace = curFace Then
                        isExist = True
                        Exit For
                    End If
                Next
            End If
            If isExist = False Then
                BrushFace.Append(curFace)
            End If
        Next

        ' Only the faces left after filtering, together with `colXModule`, go to the check
        ' content, which writes into `calcResult`.
        GetDedectionsCheckContent(BrushFace, colXModule, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' CT 计算多边形体积
    ''' </summary>
    ''' <param name="yxSolidRVT">减去的实体</param>
    ''' <param name="calcResult">计算结果</param>
    Private Sub CalcPolygonCtVol(ByVal yxSolidRVT As Solid, ByVal arrRule As ArrayList, colCT1 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        '需要扣除实体的集合
        Dim colInterSetial As New Collection

        ' Collects the selected deduction sets for `GetYDSubVol`; any category whose rule is
        ' absent leaves its field unset.
        Dim objInterInfo As New YDInterElem()
        Dim colDeduceKPole As Collection = Nothing              'K柱
        Dim colDeduceQPole As Collection = Nothing              'Q柱
        Dim colDeduceGPole As Collection = Nothing              'G Pole
        ' Holds K plus Q poles before G poles are merged in to form `objInterInfo.colInterPole`.
        Dim colDeducePole As Collection = Nothing               'PKQ柱
        Dim colDeduceQL As Collection = Nothing                 '窗台板的Q窗台板
        Dim colDeduceFL As Collection = Nothing                 '窗台板的F窗台板
        Dim colAllBoard As Collection = Nothing                 '合并窗台板
        Dim colDeduceGL As Collection = Nothing                 '窗台板的G窗台板 GL 构造

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            '添加柱子
            If arrRule.Contains(enumPole.Modify(16)) Then
                colDeduceKPole = Me.colKPole
            End If
            If arrRule.Contains(enumPole.Modify(18)) Then
                colDeduceQPole = Me.colQPole
            End If
            If arrRule.Contains(enumPole.Modify(13)) Then
                colDeduceGPole = Me.colGPole
            End If
            AddTwoCollection(colDeduceKPole, colDeduceQPole, colDeducePole)
            ' The combined pole set goes straight into `objInterInfo.colInterPole` rather than
            ' into a local.
            AddTwoCollection(colDeducePole, colDeduceGPole, objInterInfo.colInterPole)

            '添加三面墙
            If arrRule.Contains(enumWall.Modify(4)) Then
                objInterInfo.colInterTWall = Me.colTwall
            End If
            '添加飘窗墙
            If arrRule.Contains(enumQuoin.Modify(4)) Then
                objInterInfo.colInterQWall = Me.colQWall
            End If
            '添加梁
            If arrRule.Contains(enumGirder.Modify(4)) Then
                objInterInfo.colInterGirder = Me.colGirder
            End If
            '添加窗台板
            '窗台板的Q窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(7)) Then
                colDeduceQL = Me.colQL
            End If
            '窗台板的F窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(14)) Then
                colDeduceFL = Me.colFL
            End If
            AddTwoCollection(colDeduceQL, colDeduceFL, colAllBoard)
            '窗台板的G窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(8)) Then
                colDeduceGL = Me.colGL
            End If
            AddTwoCollection(colAllBoard, colDeduceGL, objInterInfo.colInterQFG1)
            '添加粗砖
            If arrRule.Contains(enumCT.Modify(0)) Then
                ' The CT deduction uses the `colCT1` argument, not the class field `Me.colCT`.
                objInterInfo.colInterCT = colCT1
            End If
            '添加抹灰层
            If arrRule.Contains(enumCD.Modify(0)) Then
                objInterInfo.colInterMCD = Me.colMCD
            End If
        End If


        ' Returns the volume of each deduction category in mm³, and fills `colInterSetial`, which
        ' later goes to the check content.
        Dim yDVolInfo As YDVolInfo = GetYDSubVol(yxSolidRVT, objInterInfo, colInterSetial, countItem)

        ' The simple box formula is used only for a rectangular `FamilyInstance` placed by a
        ' `LocationCurve`; any other element falls back to the solid's own volume.
        If Me.isRect AndAlso TypeOf Me.curEle Is FamilyInstance AndAlso Not Me.curEle.Location Is Nothing AndAlso TypeOf Me.curEle.Location Is LocationCurve Then
            calcResult.formula = enumGPY.Modify(3) & CTDbl(width / 1000) & enumGPY.Modify(17) & CTDbl(height / 1000) & enumGPY.Modify(18) & CTDbl(lenght / 1000)
            ' `width`, `height` and `lenght` are in mm; e.g. 200 × 300 × 4000 / 1e9 = 0.24 m³.
            calcResult.result = (width * height * lenght) / 1000 / 1000 / 1000
        Else
            ' Revit reports `Volume` in cubic feet; multiplying by 304.8³ gives mm³, so 1 ft³
            ' becomes 28,316,846.592 mm³, about 0.0283 m³.
            Dim objVol As Double = yxSolidRVT.Volume * 304.8 * 304.8 * 304.8
            calcResult.formula = CTDbl(objVol / 1000 / 1000 / 1000)
            calcResult.result = (objVol / 1000 / 1000 / 1000)
        End If
        ' Appends eight labelled deductions, `enumMCD.Modify(15)` to `Modify(22)`, each converted
        ' from mm³ to m³.
        calcResult.formula += enumMCD.Modify(15) & CTDbl(yDVolInfo.interPoleVol / 1000 / 1000 / 1000) & enumMCD.Modify(16) & CTDbl(yDVolInfo.interGirderVol / 1000 / 1000 / 1000) & enumMCD.Modify(17) & CTDbl(yDVolInfo.interWallVol / 1000 / 1000 / 1000) & enumMCD.Modify(18) & CTDbl(yDVolInfo.interBoardVol / 1000 / 1000 / 1000) & enumMCD.Modify(19) & CTDbl(yDVolInfo.interQFGVol / 1000 / 1000 / 1000) & enumMCD.Modify(20) & CTDbl(yDVolInfo.interCTVol / 1000 / 1000 / 1000) & enumMCD.Modify(21) & CTDbl(yDVolInfo.interYDVol / 1000 / 1000 / 1000) & enumMCD.Modify(22) & CTDbl(yDVolInfo.interMCDVol / 1000 / 1000 / 1000)
        ' Subtracts the same eight volumes, so the number matches the formula text just built.
        calcResult.result -= (yDVolInfo.interPoleVol + yDVolInfo.interGirderVol + yDVolInfo.interWallVol + yDVolInfo.interBoardVol + yDVolInfo.interQFGVol + yDVolInfo.interCTVol + yDVolInfo.interYDVol + yDVolInfo.interMCDVol) / 1000 / 1000 / 1000

        '获取检查面内容
        GetDedectionsCheckContent(Me.curEle, colInterSetial, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' CT 计算多边形面积
    ''' </summary>
    ''' <param name="colTempliteFace">所有面</param>
    ''' <param name="calcResult">计算结果</param>
    Private Sub CalcPolygonCtArea(ByVal yxSolidRVT As Solid, colTempliteFace As Collection, dtFaces As Collection, templiteArea As Double, DTArea As Double, ByVal arrRule As ArrayList, colCT1 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        '需要扣除实体的集合
        Dim colInterSetial As New Collection

        ' `isM` and `mArea` change only under rule `enumCT.Modify(15)`; then the given `DTArea`
        ' (mm²) is added to the result and `isM` is passed to the intersection and side-face
        ' helpers.
        Dim isM As Boolean = False
        Dim mArea As Double = 0
        Dim objInterInfo As New YDInterElem()

        ' The deduction sets are gathered as in the volume routine, but the locals live inside
        ' this block.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim colDeduceKPole As Collection = Nothing              'K柱
            Dim colDeduceQPole As Collection = Nothing              'Q柱
            Dim colDeduceGPole As Collection = Nothing              'G Pole
            Dim colDeducePole As Collection = Nothing               'PKQ柱
            Dim colDeduceQL As Collection = Nothing                 '窗台板的Q窗台板
            Dim colDeduceFL As Collection = Nothing                 '窗台板的F窗台板
            Dim colAllBoard As Collection = Nothing                 '合并窗台板
            Dim colDeduceGL As Collection = Nothing                 '窗台板的G窗台板 GL 构造

            If arrRule.Contains(enumPole.Modify(16)) Then
                colDeduceKPole = Me.colKPole
            End If
            If arrRule.Contains(enumPole.Modify(18)) Then
                colDeduceQPole = Me.colQPole
            End If
            If arrRule.Contains(enumPole.Modify(13)) Then
                colDeduceGPole = Me.colGPole
            End If
            AddTwoCollection(colDeduceKPole, colDeduceQPole, colDeducePole)
            AddTwoCollection(colDeducePole, colDeduceGPole, objInterInfo.colInterPole)

            '添加三面墙
            If arrRule.Contains(enumWall.Modify(4)) Then
                objInterInfo.colInterTWall = Me.colTwall
            End If
            '添加飘窗墙
            If arrRule.Contains(enumQuoin.Modify(4)) Then
                objInterInfo.colInterQWall = Me.colQWall
            End If
            '添加梁
            If arrRule.Contains(enumGirder.Modify(4)) Then
                objInterInfo.colInterGirder = Me.colGirder
            End If
            '添加窗台板
            '窗台板的Q窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(7)) Then
                colDeduceQL = Me.colQL
            End If
            '窗台板的F窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(14)) Then
                colDeduceFL = Me.colFL
            End If
            AddTwoCollection(colDeduceQL, colDeduceFL, colAllBoard)
            '窗台板的G窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(8)) Then
                colDeduceGL = Me.colGL
            End If
            AddTwoCollection(colAllBoard, colDeduceGL, objInterInfo.colInterQFG1)
            '添加粗砖
            If arrRule.Contains(enumCT.Modify(0)) Then
                ' CT deductions again come from the `colCT1` argument.
                objInterInfo.colInterCT = colCT1
            End If
            '添加抹灰层
            If arrRule.Contains(enumCD.Modify(0)) Then
                objInterInfo.colInterMCD = Me.colMCD
            End If
            If arrRule.Contains(enumCT.Modify(15)) Then
                isM = True
                ' `DTArea` is used only when M deduction is on; otherwise `mArea` stays 0 and adds
                ' nothing.
                mArea = DTArea
            End If
        End If


        ' `colTempliteFace`, `isM` and `dtFaces` go to `GetYDIntersectModule`; the module values
        ' it returns are subtracted as they are, with no /1e6 conversion, unlike `mArea`.
        Dim yDModuleInfo As YDModuleInfo = GetYDIntersectModule(yxSolidRVT, colTempliteFace, True, Nothing, isM, dtFaces, objInterInfo, colInterSetial, countItem)


        ' The rectangular shortcut requires the same `FamilyInstance` and `LocationCurve`
        ' conditions as the volume routine.
        If Me.isRect AndAlso TypeOf Me.curEle Is FamilyInstance AndAlso Not Me.curEle.Location Is Nothing AndAlso TypeOf Me.curEle.Location Is LocationCurve Then
            calcResult.formula = enumMCD.Modify(12) & CTDbl(height / 1000) & enumMCD.Modify(6) & CTDbl(width / 1000) & enumMCD.Modify(14) & CTDbl(lenght / 1000)
            ' Two heights plus one width times the length; e.g. height 300, width 200, length 4000
            ' gives (600 + 200) × 4000 / 1e6 = 3.2.
            calcResult.result = (height * 2 + width) * lenght / 1000 / 1000
        Else
            ' Otherwise the supplied `templiteArea` (mm²) is converted to m² and used as the base.
            calcResult.formula = CTDbl(templiteArea / 1000 / 1000)
            calcResult.result = (templiteArea / 1000 / 1000)
        End If
        ' The formula continues with the M area in m² and nine labelled intersection modules, in
        ' the same order as the subtraction below.
        calcResult.formula += enumGRD.Modify(9) & CTDbl(mArea / 1000 / 1000) & _
            enumEle.Modify(6) & CTDbl(yDModuleInfo.interPoleModule) & enumEle.Modify(7) & CTDbl(yDModuleInfo.interGirderModule) & enumCmptDataClass.Modify(1) & CTDbl(yDModuleInfo.interTWallModule) & enumCmptDataClass.Modify(2) & CTDbl(yDModuleInfo.interQWallModule) & enumEle.Modify(8) & CTDbl(yDModuleInfo.interBoardModule) & enumEle.Modify(9) & CTDbl(yDModuleInfo.interQFGModule) & enumEle.Modify(10) & CTDbl(yDModuleInfo.interCTModule) & enumEle.Modify(11) & CTDbl(yDModuleInfo.interYDModule) & enumEle.Modify(18) & CTDbl(yDModuleInfo.interMCDModule)
        ' `+=` keeps the base just set: the M area is added back and every module is removed.
        calcResult.result += (mArea / 1000 / 1000 - yDModuleInfo.interPoleModule - yDModuleInfo.interGirderModule - yDModuleInfo.interTWallModule - yDModuleInfo.interQWallModule - yDModuleInfo.interBoardModule - yDModuleInfo.interQFGModule - yDModuleInfo.interCTModule - yDModuleInfo.interYDModule - yDModuleInfo.interMCDModule)

        '把已经绘制的面去除
        '附加到元素上的实体面
        Dim yxRVTFace As New FaceArray
        ' Faces already in `dtFaces` are removed before the check; an empty or `Nothing` `dtFaces`
        ' keeps them all.
        For Each curFace As Autodesk.Revit.DB.Face In colTempliteFace
            Dim isExist As Boolean = False

            If Not dtFaces Is Nothing AndAlso dtFaces.Count <> 0 Then
                '排除已经绘制的面
                For Each chaFace As Autodesk.Revit.DB.Face In dtFaces
                    If chaFace = curFace Then
                        isExist = True
                        Exit For
                    End If
                Next
            End If
            If isExist = False Then
                yxRVTFace.Append(curFace)
            End If
        Next
        '获取侧面检查内容
        Me.GetSideFaceCheckContent(isM, dtFaces, calcResult)
        '获取检查面内容
        GetDedectionsCheckContent(yxRVTFace, colInterSetial, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' CT 计算刷漆面积
    ''' </summary>
    ''' <param name="colBrushFace">刷漆面</param>
    ''' <param name="dtFaces">dt实体的面</param>
    ''' <param name="calcResult">计算结果</param>
    Private Sub CalcPolygonCtBrushArea(yxSolidRVT As Solid, ByVal colBrushFace As Collection, dtFaces As Collection, brushArea As Double, dtArea As Double, ByVal arrRule As ArrayList, colCT1 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        '需要扣除实体的集合
        Dim colInterSetial As New Collection

        ' As in the area routine, `isM` and `mArea` change only under rule `enumCT.Modify(15)`,
        ' and then `dtArea` in mm² is added back.
        Dim isM As Boolean = False
        Dim mArea As Double = 0
        Dim objInterInfo As New YDInterElem()

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            Dim colDeduceKPole As Collection = Nothing              'K柱
            Dim colDeduceQPole As Collection = Nothing              'Q柱
            Dim colDeduceGPole As Collection = Nothing              'G Pole
            Dim colDeducePole As Collection = Nothing               'PKQ柱
            Dim colDeduceQL As Collection = Nothing                 '窗台板的Q窗台板
            Dim colDeduceFL As Collection = Nothing                 '窗台板的F窗台板
            Dim colAllBoard As Collection = Nothing                 '合并窗台板
            Dim colDeduceGL As Collection = Nothing                 '窗台板的G窗台板 GL 构造

            If arrRule.Contains(enumPole.Modify(16)) Then
                colDeduceKPole = Me.colKPole
            End If
            If arrRule.Contains(enumPole.Modify(18)) Then
                colDeduceQPole = Me.colQPole
            End If
            If arrRule.Contains(enumPole.Modify(13)) Then
                colDeduceGPole = Me.colGPole
            End If
            AddTwoCollection(colDeduceKPole, colDeduceQPole, colDeducePole)
            AddTwoCollection(colDeducePole, colDeduceGPole, objInterInfo.colInterPole)

            '添加三面墙
            If arrRule.Contains(enumWall.Modify(4)) Then
                objInterInfo.colInterTWall = Me.colTwall
            End If
            '添加飘窗墙
            If arrRule.Contains(enumQuoin.Modify(4)) Then
                objInterInfo.colInterQWall = Me.colQWall
            End If
            '添加梁
            If arrRule.Contains(enumGirder.Modify(4)) Then
                objInterInfo.colInterGirder = Me.colGirder
            End If
            '添加窗台板
            '窗台板的Q窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(7)) Then
                colDeduceQL = Me.colQL
            End If
            '窗台板的F窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(14)) Then
                colDeduceFL = Me.colFL
            End If
            AddTwoCollection(colDeduceQL, colDeduceFL, colAllBoard)
            '窗台板的G窗台板
            If arrRule.Contains(enumPouchingleCast.Modify(8)) Then
                colDeduceGL = Me.colGL
            End If
            AddTwoCollection(colAllBoard, colDeduceGL, objInterInfo.colInterQFG1)
            '添加粗砖
            If arrRule.Contains(enumCT.Modify(0)) Then
                ' The CT deduction uses `colCT1`, as in the other polygon routines.
                objInterInfo.colInterCT = colCT1
            End If
            '添加抹灰层
            If arrRule.Contains(enumCD.Modify(0)) Then
                objInterInfo.colInterMCD = Me.colMCD
            End If
            If arrRule.Contains(enumCT.Modify(15)) Then
                isM = True
                mArea = dtArea
            End If
        End If


        ' Intersections are measured against `colBrushFace` instead of the template faces, with
        ' the same flags as the area routine.
        Dim yDModuleInfo As YDModuleInfo = GetYDIntersectModule(yxSolidRVT, colBrushFace, True, Nothing, isM, dtFaces, objInterInfo, colInterSetial, countItem)


        ' Here `isRect` alone chooses the shortcut; there is no `FamilyInstance` or
        ' `LocationCurve` check as in the other two routines.
        If Me.isRect Then
            calcResult.formula = enumMCD.Modify(12) & CTDbl(height / 1000) & enumGPY.Modify(3) & CTDbl(width / 1000) & enumMCD.Modify(14) & CTDbl(lenght / 1000)
            ' Full perimeter times length; e.g. height 300, width 200, length 4000 gives (300 +
            ' 200) × 2 × 4000 / 1e6 = 4.0.
            calcResult.result = (height + width) * 2 * lenght / 1000 / 1000
        Else
            ' For other shapes the supplied `brushArea` in mm² becomes the base in m².
            calcResult.formula = CTDbl(brushArea / 1000 / 1000)
            calcResult.result = (brushArea / 1000 / 1000)
        End If
        ' The labels and order are the same as in the area routine, so both produce formulas of
        ' matching shape.
        calcResult.formula += enumGRD.Modify(9) & CTDbl(mArea / 1000 / 1000) & _
            enumEle.Modify(6) & CTDbl(yDModuleInfo.interPoleModule) & enumEle.Modify(7) & CTDbl(yDModuleInfo.interGirderModule) & enumCmptDataClass.Modify(1) & CTDbl(yDModuleInfo.interTWallModule) & enumCmptDataClass.Modify(2) & CTDbl(yDModuleInfo.interQWallModule) & enumEle.Modify(8) & CTDbl(yDModuleInfo.interBoardModule) & enumEle.Modify(9) & CTDbl(yDModuleInfo.interQFGModule) & enumEle.Modify(10) & CTDbl(yDModuleInfo.interCTModule) & enumEle.Modify(11) & CTDbl(yDModuleInfo.interYDModule) & enumEle.Modify(18) & CTDbl(yDModuleInfo.interMCDModule)
        ' The M area is added back and all nine modules are subtracted from the base.
        calcResult.result += (mArea / 1000 / 1000 - yDModuleInfo.interPoleModule - yDModuleInfo.interGirderModule - yDModuleInfo.interTWallModule - yDModuleInfo.interQWallModule - yDModuleInfo.interBoardModule - yDModuleInfo.interQFGModule - yDModuleInfo.interCTModule - yDModuleInfo.interYDModule - yDModuleInfo.interMCDModule)

        '把已经绘制的面去除
        '附加到元素上的实体面
        Dim yxRVTFace As New FaceArray
        ' The brush faces are filtered against `dtFaces` by `Face` equality before the side-face
        ' and deduction checks run.
        For Each curFace As Autodesk.Revit.DB.Face In colBrushFace
            Dim isExist As Boolean = False

            If Not dtFaces Is Nothing AndAlso dtFaces.Count <> 0 Then
                '排除已经绘制的面
                For Each chaFace As Autodesk.Revit.DB.Face In dtFaces
                    If chaFace = curFace Then
                        isExist = True
                        Exit For
                    End If
                Next
            End If
            If isExist = False Then
                yxRVTFace.Append(curFace)
            End If
        Next
        '获取侧面检查内容
        Me.GetSideFaceCheckContent(isM, dtFaces, calcResult)
        '获取检查面内容
        GetDedectionsCheckContent(yxRVTFace, colInterSetial, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub


End Class
