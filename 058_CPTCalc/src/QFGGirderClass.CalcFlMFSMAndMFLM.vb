' Works out pit quantities for the current element: two methods give an area from the pit's
' dimensions, and one gives a volume from a solid. All three first read arrRule, and for each rule
' keyword found they copy a class-level collection into a local holder, merging pairs of holders
' with AddTwoCollection. The area methods then gather pole and wall intersections, split colFLTemp
' into three parts, collect deductions through GetCrossGirderModule and SubEndGirder, and add
' optional door and single-wall terms. Each method builds a formula string and a numeric result,
' then passes the remaining faces or intersected elements to GetDedectionsCheckContent. Lengths
' are divided by 1000 and areas by 1000 twice before they are shown or summed.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB
Imports CptLib
Imports ComponentLib
Imports CommonLib

Imports GraphicsMathLib
Imports CadLib
Imports RevitGeometryLib

Imports QFG = RevitLib.YHRevitOperation.QFGClass
Imports ElevationLib

Imports RevitTranCxSolid

Imports RevitLib
Imports RevitCXConversionLib
Imports Graphics2DLib

Imports CptLib.CalcDataClass
Imports Func.FuncClass
Imports CptLib.ComponentClass

Imports LockClass.Lock

Partial Public Class QFGGirderClass

    Inherits BaseGraphy
    ''' <summary>
    ''' 计算矩形板坑，不开口
    ''' </summary>
    ''' <param name="colBrushFace"></param>
    ''' <param name="height"></param>
    ''' <param name="decHeight"></param>
    ''' <param name="width"></param>
    ''' <param name="length"></param>
    ''' <param name="calcResult"></param>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Sub CalcFlMFSM(ByVal colBrushFace As Collection, ByVal dtFaces As Collection,
                           ByVal height As Double, ByVal decHeight As Double, ByVal width As Double, ByVal length As Double, ByVal isWall As Boolean,
                           ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Every holder starts as Nothing and is filled only when its rule keyword is in arrRule,
        ' so a missing rule leaves that category out of all the deduction helpers called below.
        Dim colInterPole As Collection = Nothing
        Dim colInterPoleAll As Collection = Nothing
        Dim colKPoleTemp As Collection = Nothing
        Dim colQPoleTemp As Collection = Nothing
        Dim colTwallTemp As Collection = Nothing
        Dim colGPoleTemp As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim colQWallTemp As Collection = Nothing
        Dim colGLTemp As Collection = Nothing
        Dim colQLTemp As Collection = Nothing
        Dim colFLTemp As Collection = Nothing
        Dim colFLGL As Collection = Nothing
        Dim colInterQFG As Collection = Nothing
        Dim colGirderTemp As Collection = Nothing
        Dim colMCDTemp As Collection = Nothing
        ' The same colL instance goes to every helper that follows and then to
        ' GetDedectionsCheckContent, so anything added to it along the way reaches the deduction
        ' check.
        Dim colL As New Collection
        '以单壁为切分板
        Dim isDuiBan As Boolean = False
        '是否按等效计算
        Dim b500SameCut As Boolean = False
        ' When arrRule is Nothing or empty, every holder stays Nothing and both flags stay False,
        ' so the helpers get Nothing for every category and the door and single-wall terms stay
        ' zero.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '设置计算规则
            If arrRule.Contains(language.Keyword.GetString(7570)) Then
                colKPoleTemp = colKPole
            End If
            If arrRule.Contains(language.Keyword.GetString(7582)) Then
                colQPoleTemp = colQPole
            End If
            '广联达板计算主体可计算广联达板
            If arrRule.Contains(language.Keyword.GetString(14850)) Then
                colGPoleTemp = colGPole
            End If
            ' Pole groups are merged in two stages, first the K and Q holders into colInterPole
            ' and then that result with the G holder into colInterPoleAll, which is the single
            ' pole input used from here on.
            AddTwoCollection(colKPoleTemp, colQPoleTemp, colInterPole)
            AddTwoCollection(colInterPole, colGPoleTemp, colInterPoleAll)
            If arrRule.Contains(language.Keyword.GetString(4660)) Then
                colTwallTemp = colTwall
            End If
            If arrRule.Contains(language.Keyword.GetString(4710)) Then
                colQWallTemp = colQWall
            End If
            AddTwoCollection(colTwallTemp, colQWallTemp, colInterTWall)
            If arrRule.Contains(language.Keyword.GetString(4702)) Then
                colGirderTemp = colGirder
            End If
            If arrRule.Contains(language.Keyword.GetString(29280)) Then
                colQLTemp = colQL
            End If
            If arrRule.Contains(language.Keyword.GetString(15868)) Then
                colFLTemp = colFL
            End If
            AddTwoCollection(colQLTemp, colFLTemp, colFLGL)
            If arrRule.Contains(language.Keyword.GetString(15640)) Then
                colGLTemp = colGL
            End If
            ' The QL, FL and GL holders are merged the same way, in two steps, into colInterQFG,
            ' which is used only by the single-wall area call further down.
            AddTwoCollection(colFLGL, colGLTemp, colInterQFG)
            If arrRule.Contains(language.Keyword.GetString(15630)) Then
            End If
            If arrRule.Contains(language.Keyword.GetString(4690)) Then
                colMCDTemp = colMCD
            End If
            If arrRule.Contains(language.Keyword.GetString(8980)) Then
                isDuiBan = True
            End If
            ' This rule also fills colMCDTemp, so door and window elements are included even when
            ' rule 4690 is absent, and it also switches on the extra door term computed after
            ' SubEndGirder.
            If arrRule.Contains(language.Keyword.GetString(5282)) Then
                colMCDTemp = colMCD
                b500SameCut = True
            End If
        End If
        Dim colInterPoleLen As Collection = Nothing
        Dim colTwallIntersection As Collection = Nothing
        Dim colInterPoleLenTmp2 As Collection = Nothing
        Dim poleLenTmp As Double = 0
        ' GetPoleLength returns the total pole length, which is later subtracted from length, and
        ' also fills colInterPoleLen for the wall step.
        poleLenTmp = GetPoleLength(colInterPoleAll, colInterPoleLen, colL, True)
        ' GetTwallLength takes the pole intersections as input, and its output is merged with them
        ' into colTwallIntersection, which feeds the girder, door and single-wall helpers.
        GetTwallLength(colTwallTemp, colInterPoleLen, colInterPoleLenTmp2, colL)
        AddTwoCollection(colInterPoleLen, colInterPoleLenTmp2, colTwallIntersection)

        '计算层内面积，计算墙或板层内面积
        Dim totalGirder As Double = 0
        Dim totalGirderOther As Double = 0
        Dim colFLPart1 As Collection = Nothing
        Dim colFLPart2 As Collection = Nothing
        Dim colFLPart3 As Collection = Nothing
        ' ClassifyGirder splits the selected FL elements three ways: part 3 goes to
        ' GetCrossGirderModule and parts 1 and 2 go to SubEndGirder.
        ClassifyGirder(colFLTemp, colFLPart1, colFLPart2, colFLPart3)
        Dim qfgAccuracyFormula As String = Nothing
        Dim antijiaopailine As Collection = Nothing
        '存放精确的剔腔算式文本
        Dim strAccurateTjqFormula As String = ""
        ' GetCrossGirderModule fills totalGirder, totalGirderOther and qfgAccuracyFormula. Both
        ' totals are subtracted as areas in the result, and the formula text is placed into
        ' calcResult.formula unchanged.
        GetCrossGirderModule(curEle, 1, False, True, False, colGirderTemp, Nothing, Nothing, Nothing, colMCDTemp, Nothing, Nothing, colFLPart3, colTwallIntersection, antijiaopailine,
                             totalGirder, totalGirderOther, qfgAccuracyFormula, colL, strAccurateTjqFormula)

        Dim totalQLNTL As Double = 0
        Dim totalQFGHalfPole As Double = 0
        ' SubEndGirder fills totalQLNTL and totalQFGHalfPole, which are lengths taken off the pit
        ' length before it is multiplied by the section perimeter.
        SubEndGirder(curEle, colFLPart1, colFLPart2, colInterPoleAll, colGirderTemp, totalQLNTL, totalQFGHalfPole, colL)
        Dim totalMCD As Double
        ' The door term is the side area plus twice subHeightDouble plus lenDouble. For example, a
        ' side area of 200000 with subHeightDouble 100 and lenDouble 900 gives 201100, which shows
        ' as 0.2011 after division by 1000 twice.
        If b500SameCut Then
            totalMCD = GetMCDSideArea(curEle, colMCDTemp, colTwallIntersection)
            Dim lenDouble As Double = 0
            Dim subHeightDouble As Double = 0
            CalcDoorLen(colMCDTemp, colL, subHeightDouble, lenDouble, colTwallIntersection)
            totalMCD += subHeightDouble * 2 + lenDouble
        Else
            totalMCD = 0
        End If


        Dim totalFHZOLOption As Double = 0
        Dim totalFHZOL As Double = 0
        ' GetNeedCalcDTLines is given the full colGirder and the area call is given the full
        ' colQWall, whatever the 4702 and 4710 rules say. Only the returned totalFHZOLOption is
        ' added to the result.
        If isDuiBan Then
            Dim tmpColInterTWall2 As New Collection
            Dim arrTwallpoly() As CadLib.GraphicsBlock = GetWallSideNotParallelMidLine(curEle, False)
            GetNeedCalcDTLines(curEle, colGirder, tmpColInterTWall2)
            totalFHZOLOption = GetGirderDTAreaByEntity(curEle, 1, arrTwallpoly, colGirderTemp, colInterQFG, Nothing, colMCDTemp, Nothing, colQWall, colTwallIntersection, tmpColInterTWall2, colL, colTwallTemp)
        End If

        ' When isWall is True, neither formula nor result is set here, but the face filtering and
        ' deduction check below still run.
        If isWall = False Then
            calcResult.formula = language.Keyword.GetString(31106) & CTDbl(height / 1000) &
                language.Keyword.GetString(31122) & CTDbl(decHeight / 1000) &
                language.Keyword.GetString(31146) & CTDbl(width / 1000) &
                language.Keyword.GetString(31160) & CTDbl(length / 1000) &
                language.Keyword.GetString(14254) & CTDbl(totalQFGHalfPole / 1000) &
                language.Keyword.GetString(5548) & CTDbl(totalQLNTL / 1000) &
                language.Keyword.GetString(4762) & CTDbl(poleLenTmp / 1000) &
                language.Keyword.GetString(5344) & qfgAccuracyFormula &
                language.Keyword.GetString(15750) & CTDbl(totalFHZOL / 1000 / 1000) &
                 language.Keyword.GetString(9008) & CTDbl(totalFHZOLOption / 1000 / 1000) &
                language.Keyword.GetString(28420) & CTDbl(totalMCD / 1000 / 1000)
            ' Perimeter times net length, minus girder areas, plus the optional terms. For
            ' example, height 500, decHeight 100, width 300 and length 6000, with 200 half-pole, 0
            ' QL and 800 pole deductions, give (1000-100+300)*(6000-1000) = 6000000, that is 6
            ' before the girder areas are subtracted.
            calcResult.result = (2 * height - decHeight + width) * (length - totalQFGHalfPole - totalQLNTL - poleLenTmp) / 1000 / 1000 - (totalGirder + totalGirderOther) / 1000 / 1000 + totalFHZOLOption / 1000 / 1000 - totalFHZOL / 1000 / 1000 + totalMCD / 1000 / 1000
        End If
        ' Only brush faces that match no face in dtFaces are kept. When dtFaces is Nothing or
        ' empty, every brush face goes on to the deduction check.
        Dim tmpFaces As New Autodesk.Revit.DB.FaceArray
        For Each tmpFace As Autodesk.Revit.DB.Face In colBrushFace
            Dim colCheck As Boolean = False
            If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                For Each f As Autodesk.Revit.DB.Face In dtFaces
                    If f = tmpFace Then
                        colCheck = True
                        Exit For
                    End If
                Next
            End If
            If colCheck = False Then
                tmpFaces.Append(tmpFace)
            End If
        Next
        ' The filtered faces and the accumulated colL go to GetDedectionsCheckContent, together
        ' with countItem and calcResult.
        GetDedectionsCheckContent(tmpFaces, colL, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    '''  计算异形板坑，不开口
    ''' </summary>
    ''' <param name="colBrushFace">画刷面</param>
    ''' <param name="lowestFaces">最低面对象集合</param>
    ''' <param name="height">板坑高度</param>
    ''' <param name="width">板坑宽度</param>
    ''' <param name="length">板坑长度</param>
    ''' <param name="calcResult"></param>
    ''' <remarks></remarks>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Sub CalcFlMFLM(ByVal colBrushFace As Collection, ByVal lowestFaces As Collection, ByVal dtFaces As Collection,
                           ByVal height As Double, ByVal width As Double, ByVal length As Double, ByVal isWall As Boolean,
                           ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' The setup up to the helper calls repeats the rectangular method, so a change to the rule
        ' handling has to be made in both places.
        Dim colInterPole As Collection = Nothing
        Dim colInterPoleAll As Collection = Nothing
        Dim colKPoleTemp As Collection = Nothing
        Dim colQPoleTemp As Collection = Nothing
        Dim colTwallTemp As Collection = Nothing
        Dim colGPoleTemp As Collection = Nothing
        Dim colInterTWall As Collection = Nothing
        Dim colQWallTemp As Collection = Nothing
        Dim colGLTemp As Collection = Nothing
        Dim colQLTemp As Collection = Nothing
        Dim colFLTemp As Collection = Nothing
        Dim colFLGL As Collection = Nothing
        Dim colInterQFG As Collection = Nothing
        Dim colGirderTemp As Collection = Nothing
        Dim colMCDTemp As Collection = Nothing
        Dim colL As New Collection
        '以单壁为切分板
        Dim isDuiBan As Boolean = False
        '是否按等效计算
        Dim b500SameCut As Boolean = False
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '设置计算规则
            If arrRule.Contains(language.Keyword.GetString(7570)) Then
                colKPoleTemp = colKPole
            End If
            If arrRule.Contains(language.Keyword.GetString(7582)) Then
                colQPoleTemp = colQPole
            End If
            '广联达板计算主体可计算广联达板
            If arrRule.Contains(language.Keyword.GetString(14850)) Then
                colGPoleTemp = colGPole
            End If
            AddTwoCollection(colKPoleTemp, colQPoleTemp, colInterPole)
            AddTwoCollection(colInterPole, colGPoleTemp, colInterPoleAll)
            If arrRule.Contains(language.Keyword.GetString(4660)) Then
                colTwallTemp = colTwall
            End If
            If arrRule.Contains(language.Keyword.GetString(4710)) Then
                colQWallTemp = colQWall
            End If
            AddTwoCollection(colTwallTemp, colQWallTemp, colInterTWall)
            If arrRule.Contains(language.Keyword.GetString(4702)) Then
                colGirderTemp = colGirder
            End If
            If arrRule.Contains(language.Keyword.GetString(29280)) Then
                colQLTemp = colQL
            End If
            If arrRule.Contains(language.Keyword.GetString(15868)) Then
                colFLTemp = colFL
            End If
            AddTwoCollection(colQLTemp, colFLTemp, colFLGL)
            If arrRule.Contains(language.Keyword.GetString(15640)) Then
                colGLTemp = colGL
            End If
            AddTwoCollection(colFLGL, colGLTemp, colInterQFG)
            If arrRule.Contains(language.Keyword.GetString(15630)) Then
                '计算玻璃幕墙
            End If
            If arrRule.Contains(language.Keyword.GetString(4690)) Then
                colMCDTemp = colMCD
            End If
            If arrRule.Contains(language.Keyword.GetString(8980)) Then
                isDuiBan = True
            End If
            If arrRule.Contains(language.Keyword.GetString(5282)) Then
                colMCDTemp = colMCD
                b500SameCut = True
            End If
        End If
        Dim colInterPoleLen As Collection = Nothing
        Dim colTwallIntersection As Collection = Nothing
        Dim colIntersectionIns As Collection = Nothing
        Dim poleLenTmp As Double = 0
        poleLenTmp = GetPoleLength(colInterPoleAll, colInterPoleLen, colL, True)
        ' Here the wall output goes into colTwallIntersection and the merged set into
        ' colIntersectionIns. colIntersectionIns plays the part that colTwallIntersection plays in
        ' the rectangular method.
        GetTwallLength(colTwallTemp, colInterPoleLen, colTwallIntersection, colL)
        AddTwoCollection(colInterPoleLen, colTwallIntersection, colIntersectionIns)

        '计算层内面积，计算墙或板层内面积
        Dim totalGirder As Double = 0
        Dim totalGirderOther As Double = 0
        Dim colFLPart1 As Collection = Nothing
        Dim colFLPart2 As Collection = Nothing
        Dim colFLPart3 As Collection = Nothing
        ClassifyGirder(colFLTemp, colFLPart1, colFLPart2, colFLPart3)
        Dim qfgAccuracyFormula As String = Nothing
        Dim antijiaopailine As Collection = Nothing
        '存放精确的剔腔算式文本
        Dim strAccurateTjqFormula As String = ""
        ' This call differs from the rectangular one only in its fifth argument, True here instead
        ' of False, and in the merged intersection set it receives.
        GetCrossGirderModule(curEle, 1, False, True, True, colGirderTemp, Nothing, Nothing, Nothing, colMCDTemp, Nothing, Nothing, colFLPart3, colIntersectionIns, antijiaopailine, totalGirder, totalGirderOther, qfgAccuracyFormula, colL, strAccurateTjqFormula)

        ' The door term is worked out before SubEndGirder here, the reverse of the rectangular
        ' method, so colL receives these two calls in the opposite order.
        Dim totalMCD As Double
        If b500SameCut Then
            totalMCD = GetMCDSideArea(curEle, colMCDTemp, colIntersectionIns)
            Dim lenDouble As Double = 0
            Dim subHeightDouble As Double = 0
            CalcDoorLen(colMCDTemp, colL, subHeightDouble, lenDouble, colIntersectionIns)
            totalMCD += (subHeightDouble * 2 + lenDouble)
        Else
            totalMCD = 0
        End If


        Dim totalQLNTL As Double = 0
        Dim totalQFGHalfPole As Double = 0
        SubEndGirder(curEle, colFLPart1, colFLPart2, colInterPoleAll, colGirderTemp, totalQLNTL, totalQFGHalfPole, colL)

        Dim totalFHZOLOption As Double = 0
        Dim totalFHZOL As Double = 0
        If isDuiBan Then
            Dim tmpColInterTWall2 As New Collection
            Dim arrTwallpoly() As CadLib.GraphicsBlock = GetWallSideNotParallelMidLine(curEle, False)
            GetNeedCalcDTLines(curEle, colGirder, tmpColInterTWall2)
            totalFHZOLOption = GetGirderDTAreaByEntity(curEle, 1, arrTwallpoly, colGirderTemp, colInterQFG, Nothing, colMCDTemp, Nothing, colQWall, colIntersectionIns, tmpColInterTWall2, colL, colTwallTemp)
        End If

        If isWall = False Then
            calcResult.formula = language.Keyword.GetString(31106) & CTDbl(height / 1000) &
                language.Keyword.GetString(31146) & CTDbl(width / 1000) &
                language.Keyword.GetString(31160) & CTDbl(length / 1000) &
                language.Keyword.GetString(14254) & CTDbl(totalQFGHalfPole / 1000) &
                language.Keyword.GetString(5548) & CTDbl(totalQLNTL / 1000) &
                language.Keyword.GetString(4762) & CTDbl(poleLenTmp / 1000) &
                language.Keyword.GetString(5344) & qfgAccuracyFormula &
                language.Keyword.GetString(15750) & CTDbl(totalFHZOL / 1000 / 1000) &
                 language.Keyword.GetString(9008) & CTDbl(totalFHZOLOption / 1000 / 1000) &
                language.Keyword.GetString(28420) & CTDbl(totalMCD / 1000 / 1000)
            ' There is no decHeight and totalGirderOther is not subtracted. For example, height
            ' 500, width 300 and length 6000 with 1000 of length deductions give 800*5000 =
            ' 4000000, that is 4 before totalGirder is subtracted.
            calcResult.result = (height + width) * (length - totalQFGHalfPole - totalQLNTL - poleLenTmp) / 1000 / 1000 - totalGirder / 1000 / 1000 + totalFHZOLOption / 1000 / 1000 - totalFHZOL / 1000 / 1000 + totalMCD / 1000 / 1000
        End If
        Dim tmpFaces As New Autodesk.Revit.DB.FaceArray
        For Each tmpFace As Autodesk.Revit.DB.Face In colBrushFace
            Dim colCheck As Boolean = False
            If dtFaces IsNot Nothing AndAlso dtFaces.Count <> 0 Then
                For Each f As Autodesk.Revit.DB.Face In dtFaces
                    If f = tmpFace Then
                        colCheck = True
                        Exit For
                    End If
                Next
            End If
            If colCheck = False Then
                ' A face that passed the dtFaces check is also dropped if it matches one of
                ' lowestFaces, so both sets are left out of the deduction check.
                Dim isLowestFaces As Boolean = False
                If lowestFaces IsNot Nothing AndAlso lowestFaces.Count <> 0 Then
                    For Each f As Autodesk.Revit.DB.Face In lowestFaces
                        If f = tmpFace Then
                            isLowestFaces = True
                            Exit For
                        End If
                    Next
                End If
                If isLowestFaces = False Then
                    tmpFaces.Append(tmpFace)
                End If
            End If
        Next
        GetDedectionsCheckContent(tmpFaces, colL, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' 计算广联达板坑（多面体图形）的体积或面积
    ''' </summary>
    ''' <param name="yxSolidRVT">创建的模型线被Solid包围成的空间 </param>
    ''' <param name="arrRule">扣减规则</param>
    ''' <param name="calcResult">返回结果为算式--结果</param>
    ''' <remarks></remarks>
    <MethodImpl(MethodImplOptions.NoInlining)> _
    Private Sub CalcPolygonFlVol(ByVal yxSolidRVT As Solid, ByVal arrRule As ArrayList, ByVal colFl1 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' colInter collects the elements that GetYDSubVol finds, and interElem carries the
        ' rule-selected collections into that call.
        Dim colInter As New Collection
        Dim interElem As New YDInterElem
        Dim colInterPole As Collection = Nothing
        Dim colKPoleTemp As Collection = Nothing
        Dim colQPoleTemp As Collection = Nothing
        Dim colTwallTemp As Collection = Nothing
        Dim colGpoleTemp As Collection = Nothing
        Dim colQWallTemp As Collection = Nothing
        Dim colGLTemp As Collection = Nothing
        Dim colQLTemp As Collection = Nothing
        Dim colFLTemp As Collection = Nothing
        Dim colFLGL As Collection = Nothing
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            '设置计算规则
            If arrRule.Contains(language.Keyword.GetString(7570)) Then
                colKPoleTemp = colKPole
            End If
            If arrRule.Contains(language.Keyword.GetString(7582)) Then
                colQPoleTemp = colQPole
            End If
            '广联达板计算主体可计算广联达板
            If arrRule.Contains(language.Keyword.GetString(14850)) Then
                colGpoleTemp = colGPole
            End If
            AddTwoCollection(colKPoleTemp, colQPoleTemp, colInterPole)
            ' Unlike the area methods, merged collections go straight into interElem fields. Any
            ' field left Nothing means that category is not passed for deduction.
            AddTwoCollection(colInterPole, colGpoleTemp, interElem.colInterPole)
            If arrRule.Contains(language.Keyword.GetString(4660)) Then
                colTwallTemp = colTwall
            End If
            If arrRule.Contains(language.Keyword.GetString(4710)) Then
                colQWallTemp = colQWall
            End If
            AddTwoCollection(colTwallTemp, colQWallTemp, interElem.colInterTWall)
            If arrRule.Contains(language.Keyword.GetString(4702)) Then
                interElem.colInterGirder = colGirder
            End If
            If arrRule.Contains(language.Keyword.GetString(29280)) Then
                colQLTemp = colQL
            End If
            If arrRule.Contains(language.Keyword.GetString(15868)) Then
                ' The FL category comes from the colFl1 argument, not from the class-level colFL
                ' used by the area methods.
                colFLTemp = colFl1
            End If
            AddTwoCollection(colQLTemp, colFLTemp, colFLGL)
            If arrRule.Contains(language.Keyword.GetString(15640)) Then
                colGLTemp = colGL
            End If
            AddTwoCollection(colFLGL, colGLTemp, interElem.colInterQFG1)
            If arrRule.Contains(language.Keyword.GetString(15630)) Then
                '计算玻璃幕墙
            End If
            If arrRule.Contains(language.Keyword.GetString(4690)) Then
                interElem.colInterMCD = colMCD
            End If
        End If
        ' GetYDSubVol returns the intersected volume of each category in volInfo, and all eight of
        ' them are subtracted below.
        Dim volInfo As YDVolInfo = GetYDSubVol(yxSolidRVT, interElem, colInter, countItem)

        ' For a rectangular family instance with a curve location, the gross volume is width times
        ' height times lenght from class fields instead of the solid. For example, 300, 500 and
        ' 6000 give 900000000, shown as 0.9.
        If isRect AndAlso TypeOf (curEle) Is FamilyInstance AndAlso curEle.Location IsNot Nothing AndAlso TypeOf (curEle.Location) Is LocationCurve Then
            calcResult.formula = language.Keyword.GetString(10782) & CTDbl(width / 1000) & language.Keyword.GetString(10794) & CTDbl(height / 1000) & language.Keyword.GetString(23752) & CTDbl(lenght / 1000)
            calcResult.result = width * height * lenght / 1000 / 1000 / 1000
        Else
            ' Revit's Solid.Volume is in cubic feet, and 304.8 mm per foot cubed converts it to
            ' cubic millimetres. One cubic foot becomes about 28316847, that is about 0.0283 after
            ' division by 1000 three times.
            Dim vol1 As Double = yxSolidRVT.Volume * 304.8 * 304.8 * 304.8

            calcResult.formula = CTDbl(vol1 / 1000 / 1000 / 1000)
            calcResult.result = vol1 / 1000 / 1000 / 1000
        End If

        ' Each intersected volume is appended as its own labelled term, converted the same way as
        ' the gross volume.
        calcResult.formula &= language.Keyword.GetString(7742) & CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000) & language.Keyword.GetString(7834) & CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000) & _
         language.Keyword.GetString(9662) & CTDbl(volInfo.interWallVol / 1000 / 1000 / 1000) & language.Keyword.GetString(7860) & CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000)
        calcResult.formula &= language.Keyword.GetString(30970) & CTDbl(volInfo.interQFGVol / 1000 / 1000 / 1000) & language.Keyword.GetString(30988) & CTDbl(volInfo.interCTVol / 1000 / 1000 / 1000) & _
         language.Keyword.GetString(29330) & CTDbl(volInfo.interYDVol / 1000 / 1000 / 1000) & language.Keyword.GetString(13524) & CTDbl(volInfo.interMCDVol / 1000 / 1000 / 1000)
        ' The sum of all eight intersected volumes is taken off once, so the result is the gross
        ' volume minus every deducted part.
        calcResult.result -= (volInfo.interPoleVol + volInfo.interGirderVol + volInfo.interWallVol + volInfo.interBoardVol + volInfo.interQFGVol + volInfo.interCTVol + volInfo.interYDVol + volInfo.interMCDVol) / 1000 / 1000 / 1000
        ' This overload receives the element and the intersected elements collected in colInter,
        ' not a face array.
        GetDedectionsCheckContent(curEle, colInter, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
End Class
