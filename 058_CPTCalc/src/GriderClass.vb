' Computes the net length of a beam for a quantity item: the gross length minus the parts taken up
' by neighbouring elements that the deduction rules select. Both CalcGirderLen overloads turn the
' rule names in arrRule into collections on a GirderVolInterELem and measure the overlap with
' curEle. Each then writes a readable formula and a numeric result into calcResult, and passes the
' collected exclusion elements to GetDedectionsCheckContent. The first overload works from the
' stored length, width and height fields in millimetres, and for family instances it converts
' overlap volumes into equivalent lengths. The second measures along a supplied list of curves
' given in internal feet.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System.Collections
Imports System.Linq
Imports CptLib
Imports ElevationLib
Imports CadLib

Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Shared fields, so every GriderClass instance reads and writes the same value, and changing
    ''' it from one instance changes it for all.
    ''' </summary>
    Public Shared MFno As Integer = 302
    Public Shared MediaLineFno As Integer = 301

    '高--转化为毫米
    Private height As Double
    '宽--转化为毫米
    Private width As Double
    '长--转化为毫米
    Private length As Double
    Private GriderMidLine As GraphicsBlock
    Private UpHeight As Integer = 0
    Private downheight As Integer = 0

    Private IsRect As Boolean
    '是否创建线性构件
    Private IsNotLineCpt As Boolean
    '是否创建直线构件
    Private IsNotMidLineCpt As Boolean
    '是否含是否有悬挑主筋
    Private IsCantilevelred As Boolean
    '判断措施基线是否为圆弧
    Private IsSlopeArc As Boolean
    Private isCalcSlope As Boolean
    Private isSlope As Boolean
    Private IsMouldOfArea As Boolean
    '获取底部模板的面
    Private leftPf As PlanarFace
    Private rightPf As PlanarFace
    ''' <summary>
    ''' These candidate element sets start as Nothing. CalcGirderLen either hands several of them
    ''' straight to the deduction holder or filters them against curEle, depending on the rule.
    ''' </summary>
    Private colYZZ As Collection = Nothing
    Private colYZL As Collection = Nothing
    Private colYZQ As Collection = Nothing
    Private colYZNEQ As Collection = Nothing
    Private colYZB As Collection = Nothing
    Private colYZYTB As Collection = Nothing
    Private colYZKTB As Collection = Nothing
    Private colYZLT As Collection = Nothing
    Private colPole As Collection = Nothing
    Private colKQZ As Collection = Nothing
    Private colFloor As Collection = Nothing
    Private colTwall As Collection = Nothing
    Private colGirder As Collection = Nothing
    Private colHJD As Collection = Nothing
    Private colJCL As Collection = Nothing
    Private colGZ As Collection = Nothing
    Private colLCZS As Collection = Nothing
    Private colTYTG As Collection = Nothing
    Private colYX As Collection = Nothing
    Private colZM As Collection = Nothing
    Private colXG As Collection = Nothing
    Private colStairsLanding As Collection = Nothing
    Private colStairs As Collection = Nothing
    Private colYP As Collection = Nothing
    Private colLJY As Collection = Nothing
    Private isGirderAmountByHeight As Boolean = False

    ''' <summary>
    ''' Works out the net length in metres of curEle from the length, width and height fields, which
    ''' are in millimetres. The rule strings in arrRule choose which neighbouring elements are
    ''' deducted, and countItem is passed through to the intersection and check routines.
    ''' </summary>
    Private Sub CalcGirderLen(ByVal arrRule As ArrayList, ByVal colCrossGirder1 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Holds the deduction sets, one per category. Any category whose rule is absent is left
        ' unassigned on it.
        Dim girderVolInterElem As New CPTCalc.GirderVolInterELem
        '  Rule
        Dim exceptCreateElemCol As New Collection
        ' A Nothing or empty rule list skips every assignment, so nothing is deducted and the
        ' result is the gross length.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣构造柱") Then
                ' colKQZ is handed over whole, unlike the filtered sets below, which are first
                ' narrowed by FilterIntersectElement to the elements it returns for curEle.
                girderVolInterElem.colInterPole = colKQZ

            End If
            If arrRule.Contains("扣洞口") Then
                girderVolInterElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
            End If

            If arrRule.Contains("扣窗台") Then
                girderVolInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
            End If
            If arrRule.Contains("扣翻口墙部分梁") Then
                girderVolInterElem.colInterTWall = colTwall '考虑墙上的附属构件
            End If
            If arrRule.Contains("扣翻圈梁或圈梁") Then
                ' Crossing beams come from the caller's colCrossGirder1 rather than from the
                ' colGirder field.
                girderVolInterElem.colInterGirder = colCrossGirder1 '考虑墙上的附属构件
            End If
            If arrRule.Contains("扣翻板或板") Then
                girderVolInterElem.colInterBoard = colFloor '考虑墙上的附属构件
            End If
            If arrRule.Contains("扣护坡道") Then
                girderVolInterElem.colInterHJD = colHJD
            End If

            If arrRule.Contains("扣体育台阶") Then
                girderVolInterElem.colInterTYTG = colTYTG
            End If
            If arrRule.Contains("扣体育台贯通") Then
            End If
            If arrRule.Contains("扣电缆井") Then
                girderVolInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
            End If
            ' Either rule name enables the same deduction from colDLJC.
            If arrRule.Contains("扣电缆井窨井坑") OrElse arrRule.Contains("RULE_DLJC_ALT") Then
                girderVolInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains("扣集水井") Then
                girderVolInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains("扣集尘坑") Then
                girderVolInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            ' Both rule names select the same colTXJC set, so listing both has the same effect as
            ' listing one.
            If arrRule.Contains("扣检查井") OrElse arrRule.Contains("扣砼检查井") Then
                girderVolInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains("扣塑料检查井") Then
                girderVolInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
            End If


        End If
        ' Family instances are measured by solid overlap volume. Any other element goes through
        ' the length-based GetInterLen path.
        If TypeOf curEle Is FamilyInstance Then
            Dim isError As Boolean = False

            ' exceptCreateElemCol is a reference-type Collection, so whatever this routine adds to
            ' it is seen later by GetDedectionsCheckContent.
            Dim volInfo As GirderVolInfo = GetPolygonGirderIntersectVol1(curEle, True, True, True, girderVolInterElem,
                                                           exceptCreateElemCol, countItem, isError)
            ' When the first volume routine reports failure through isError, the second one runs
            ' and its result replaces volInfo entirely.
            If isError Then
                volInfo = GetPolygonGirderIntersectVol2(curEle, True, True, True, girderVolInterElem, exceptCreateElemCol, countItem)
            End If
            ' length is in millimetres, so dividing by 1000 gives metres; for example, 6000
            ' becomes 6.
            calcResult.formula = "扣构件长(" & CTDbl(length / 1000)
            calcResult.result = length / 1000
            ' Each deducted volume is turned into an equivalent length. The mm³ value is divided
            ' by 1000 three times to give m³, then divided by the section area in m². Example: an
            ' opening volume of 60,000,000 mm³ is 0.06 m³, and with width 200 and height 300 the
            ' section is 0.2 × 0.3 = 0.06 m², so 1 m is shown as deducted.
            calcResult.formula &= ")扣圆柱砖模板体积(" & CTDbl(volInfo.interYZZVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣圆拱砖模板体积(" & CTDbl(volInfo.interYZLVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣圆球砖模板体积(" & CTDbl(volInfo.interYZQVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣异形梁砖模板体积(" & CTDbl(volInfo.InterYZNEQVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣半圆壳体砖模板体积(" & CTDbl(volInfo.interYZBVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣圆台壳体砖模板体积(" & CTDbl(volInfo.interYZYTBVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣锅台壳体砖模板体积(" & CTDbl(volInfo.interYZKTBVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣壳体砖模板体积(" & CTDbl(volInfo.interYZLTVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣洞口体积(" & CTDbl(volInfo.interXGVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣电缆井长度(" & CTDbl(volInfo.interMTJVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣电缆井窨井坑(" & CTDbl(volInfo.interDLJCVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣集水井长(" & CTDbl(volInfo.interJSJVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣集尘坑长(" & CTDbl(volInfo.interJCLVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣检查井长(" & CTDbl(volInfo.interTXJCVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣塑料检查井长(" & CTDbl(volInfo.interSBJCVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣窗台长(" & CTDbl(volInfo.interZMVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣构造柱长(" & CTDbl(volInfo.interPoleVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣护坡道长(" & CTDbl(volInfo.interHJDVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣圈梁长(" & CTDbl(volInfo.interGirderVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) &
                         ")扣墙长(" & CTDbl(volInfo.interTWallVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣板长(" & CTDbl(volInfo.interBoardVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000))) & ")扣台阶贯通(" & CTDbl(volInfo.interTYTGVol / 1000 / 1000 / 1000 / (width / 1000 * (height / 1000)))

            ' Applies the same conversion once to the sum of all the volumes, so the result equals
            ' the gross length minus the terms listed in the formula. A new category has to be
            ' added in both places. Continuing the example, 6 − 1 gives 5 m.
            calcResult.result -= (volInfo.interYZZVol + volInfo.interYZLVol + volInfo.interYZQVol + volInfo.InterYZNEQVol + volInfo.interYZBVol _
                + volInfo.interYZYTBVol + volInfo.interYZKTBVol + volInfo.interYZLTVol _
                + volInfo.interXGVol + volInfo.interMTJVol + volInfo.interDLJCVol _
                + volInfo.interJSJVol + volInfo.interJCLVol + volInfo.interTXJCVol + volInfo.interSBJCVol + volInfo.interZMVol _
                + volInfo.interPoleVol + volInfo.interHJDVol + volInfo.interTWallVol + volInfo.interGirderVol + volInfo.interBoardVol + volInfo.interTYTGVol) _
               / (width / 1000 * (height / 1000)) / 1000 / 1000 / 1000
        Else
            ' Here the deductions come back as lengths and are subtracted directly alongside
            ' length / 1000 in metres. The circular and shell categories of the volume branch have
            ' no counterpart in this formula.
            Dim lenInfo As GirderLenInfo = GetInterLen(curEle, girderVolInterElem, exceptCreateElemCol)
            calcResult.formula = "扣构件长(" & CTDbl(length / 1000) & ")" & "扣电缆井长度(" & CTDbl(lenInfo.interMTJLen) & ")扣电缆井窨井坑(" & CTDbl(lenInfo.interDLJCLen) & ")扣集水井长(" & CTDbl(lenInfo.interJSJLen) & ")扣集尘坑长(" & CTDbl(lenInfo.interJCLLen) & ")扣检查井长(" & CTDbl(lenInfo.interTXJCLen) & ")扣塑料检查井长(" & CTDbl(lenInfo.interSBJCLen) & ")扣窗台长(" & CTDbl(lenInfo.interZMLen) & ")" & "扣构造柱长(" & CTDbl(lenInfo.interPoleLen) & ")扣护坡道长(" & CTDbl(lenInfo.interHJDLen) & ")扣圈梁长(" & CTDbl(lenInfo.interGirderLen) & ")" & "扣墙长(" & CTDbl(lenInfo.interTWallLen) & ")扣板长(" & CTDbl(lenInfo.interBoardLen) & ")扣台阶贯通(" & CTDbl(lenInfo.interTYTGLen)
            ' Each length named in the formula above is subtracted exactly once, so the formula
            ' text and the result stay consistent.
            calcResult.result = length / 1000 - lenInfo.interMTJLen - lenInfo.interDLJCLen - lenInfo.interJSJLen - lenInfo.interJCLLen - lenInfo.interTXJCLen - lenInfo.interSBJCLen - lenInfo.interZMLen _
                  - lenInfo.interPoleLen - lenInfo.interHJDLen - lenInfo.interGirderLen - lenInfo.interTWallLen - lenInfo.interBoardLen - lenInfo.interTYTGLen
        End If


        ' Runs after calcResult has been filled. It receives the exclusion elements gathered
        ' during measurement and the current type from MemoryProperDataClass.
        GetDedectionsCheckContent(curEle, exceptCreateElemCol, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Variant that measures along the given curves instead of the stored length field. It always
    ''' takes the length-based path whatever kind of element curEle is, and width and height are not
    ''' used.
    ''' </summary>
    Private Sub CalcGirderLen(ByVal listCurve As List(Of Autodesk.Revit.DB.Curve), ByVal arrRule As ArrayList, ByVal colCrossGirder1 As Collection, ByRef calcResult As CalcResult, ByVal countItem As String)
        Dim girderVolInterElem As New CPTCalc.GirderVolInterELem
        '  Rule
        Dim exceptCreateElemCol As New Collection
        ' Same rule-to-collection mapping as the other overload. A change to one block must be
        ' mirrored in the other, or the two overloads will deduct different categories.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("扣构造柱") Then
                girderVolInterElem.colInterPole = colKQZ
            End If
            If arrRule.Contains("扣洞口") Then
                girderVolInterElem.colInterXG = FilterIntersectElement(curEle, colXG, True)
            End If

            If arrRule.Contains("扣窗台") Then
                girderVolInterElem.colInterZM = FilterIntersectElement(curEle, colZM, True)
            End If
            If arrRule.Contains("扣翻口墙部分梁") Then
                girderVolInterElem.colInterTWall = colTwall '考虑墙上的附属构件
            End If
            If arrRule.Contains("扣翻圈梁或圈梁") Then
                girderVolInterElem.colInterGirder = colCrossGirder1 '考虑墙上的附属构件
            End If
            If arrRule.Contains("扣翻板或板") Then
                girderVolInterElem.colInterBoard = colFloor '考虑墙上的附属构件
            End If
            If arrRule.Contains("扣护坡道") Then
                girderVolInterElem.colInterHJD = colHJD
            End If
            If arrRule.Contains("扣体育台阶") Then
                girderVolInterElem.colInterTYTG = colTYTG
            End If
            If arrRule.Contains("扣体育台贯通") Then
            End If
            If arrRule.Contains("扣电缆井") Then
                girderVolInterElem.colInterMTJ = FilterIntersectElement(curEle, colMtj, True)
            End If
            If arrRule.Contains("扣电缆井窨井坑") OrElse arrRule.Contains("RULE_DLJC_ALT") Then
                girderVolInterElem.colInterDLJC = FilterIntersectElement(curEle, colDLJC, True)
            End If
            If arrRule.Contains("扣集水井") Then
                girderVolInterElem.colInterJSJ = FilterIntersectElement(curEle, colJSJ, True)
            End If
            If arrRule.Contains("扣集尘坑") Then
                girderVolInterElem.colInterJCL = FilterIntersectElement(curEle, colJCL, True)
            End If
            If arrRule.Contains("扣检查井") OrElse arrRule.Contains("扣砼检查井") Then
                girderVolInterElem.colInterTXJC = FilterIntersectElement(curEle, colTXJC, True)
            End If
            If arrRule.Contains("扣塑料检查井") Then
                girderVolInterElem.colInterSBJC = FilterIntersectElement(curEle, colSBJC, True)
            End If


        End If

        '根据定位线计算长
        Dim tmpLen As Double = listCurve.Sum(Function(e As Autodesk.Revit.DB.Curve) e.Length * 304.8 / 1000)
        ' Curve lengths are in internal feet: multiplying by 304.8 gives millimetres and dividing
        ' by 1000 gives metres, so a 10 ft curve becomes 3.048. An empty list sums to 0, so the
        ' element's own location curve is used instead. If it has none, the gross length stays 0.
        If tmpLen = 0 Then
            If curEle.Location IsNot Nothing AndAlso TypeOf curEle.Location Is LocationCurve Then
                tmpLen = CType(curEle.Location, LocationCurve).Curve.Length * 304.8 / 1000
            End If
        End If
        ' This GetInterLen overload also receives listCurve, and it fills the same
        ' exceptCreateElemCol that the check step reads afterwards.
        Dim lenInfo As GirderLenInfo = GetInterLen(curEle, listCurve, girderVolInterElem, exceptCreateElemCol)
        calcResult.formula = "扣构件长(" & CTDbl(tmpLen) & ")" & "扣电缆井长度(" & CTDbl(lenInfo.interMTJLen) & ")扣电缆井窨井坑(" & CTDbl(lenInfo.interDLJCLen) & ")扣集水井长(" & CTDbl(lenInfo.interJSJLen) & ")扣集尘坑长(" & CTDbl(lenInfo.interJCLLen) & ")扣检查井长(" & CTDbl(lenInfo.interTXJCLen) & ")扣塑料检查井长(" & CTDbl(lenInfo.interSBJCLen) & ")扣窗台长(" & CTDbl(lenInfo.interZMLen) & ")" & "扣构造柱长(" & CTDbl(lenInfo.interPoleLen) & ")扣护坡道长(" & CTDbl(lenInfo.interHJDLen) & ")扣圈梁长(" & CTDbl(lenInfo.interGirderLen) & ")" & "扣墙长(" & CTDbl(lenInfo.interTWallLen) & ")扣板长(" & CTDbl(lenInfo.interBoardLen) & ")扣台阶贯通(" & CTDbl(lenInfo.interTYTGLen)
        ' Net length is tmpLen minus every deducted length listed in the formula. For example,
        ' 3.048 with a 0.2 crossing beam deduction gives 2.848.
        calcResult.result = tmpLen - lenInfo.interMTJLen - lenInfo.interDLJCLen - lenInfo.interJSJLen - lenInfo.interJCLLen - lenInfo.interTXJCLen - lenInfo.interSBJCLen - lenInfo.interZMLen _
                  - lenInfo.interPoleLen - lenInfo.interHJDLen - lenInfo.interGirderLen - lenInfo.interTWallLen - lenInfo.interBoardLen - lenInfo.interTYTGLen


        ' Passes the curve list in place of curEle, alongside the exclusion elements collected
        ' while the deductions were measured.
        GetDedectionsCheckContent(listCurve, exceptCreateElemCol, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
