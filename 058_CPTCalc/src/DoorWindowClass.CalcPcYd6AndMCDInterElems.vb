' Part of DoorWindowClass that turns millimetre dimensions and Revit geometry into quantity
' results: each calculation writes a readable formula string and a numeric value into calcResult,
' in m² or m³. The rule keys in arrRule decide which terms are included or which intersecting
' elements are deducted. InitIntersectComponent must run before GetAllMCDInterElems, which sorts
' elements intersecting the given element into colPole and colTWall. The CalcYd methods hand those
' collections to GetInterArea or GetInterVol for deductions. The CalcPc methods can append a
' side-wall formula and result that the caller has already computed.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports LockClass
Imports CPTCalc.DimensionElem
Imports ProjectXmlAndImge
Imports ImageComponent
Imports Autodesk.Revit.UI.Selection
Imports ComponentProper.ResolveData
Imports CptLib.CalcGDStr
Imports ElevationLib

Partial Public Class DoorWindowClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Computes a wall area in m²: the summed face area, plus an optional extra area, minus a
    ''' bottom strip, minus both intersection amounts. It writes the result to calcResult and to the
    ''' two ByRef outputs, so a caller can pass it on to CalcPcArea6.
    ''' </summary>
    Private Sub CalcYdArea5(arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String, listFace As List(Of Face), listAllFace As List(Of Face),
                            ydSolid As Solid, bottomlenght1 As Double, bottomwidth2 As Double, bottomlenght2 As Double, bottomwidth1 As Double, bottomheight As Double,
                            wallply1 As Double, wallply2 As Double, ydHeight As Double, ByRef calcYDAreaFormula As String, ByRef calcYDAreaResult As Double)
        Dim colPorF As Collection = Nothing
        Dim colTw As Collection = Nothing
        Dim listF As List(Of Face) = listFace
        Dim FaceArea As Double = 0
        ' A Nothing or empty rule list leaves both collections Nothing and FaceArea at 0, so
        ' GetInterArea gets no columns or masonry walls to deduct.
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("墙面积-洞口面积") Then 'D5面积计算
                '墙面积要减去柱子
                colPorF = colPole
            End If
            If arrRule.Contains("墙面积-洞口面积(砌体墙)") Then 'D5面积计算
                '墙面积要减去砌体墙
                colTw = colTWall
            End If
            If arrRule.Contains("全墙面积-洞口面积") Then 'D5面积计算
                ' Only the face list handed to GetInterArea changes here; totalFaceArea below
                ' still sums listFace.
                listF = listAllFace
                ' Both wall thicknesses times the height, in mm², added as extra area.
                FaceArea = (wallply1 + wallply2) * ydHeight
            End If
        End If
        Dim killInterArea As Double = 0
        Dim addInterArea As Double = 0
        Dim totalFaceArea As Double = 0
        For Each curFace As Face In listFace  '构件土方面积
            ' Revit reports face areas in square feet; multiplying by 304.8 twice gives mm², which
            ' later divide by 1000 twice to reach m².
            totalFaceArea += curFace.Area * 304.8 * 304.8
        Next

        '要减去墙洞、杯口的面积
        GetInterArea(ydSolid, listF, colPorF, colTw, killInterArea, addInterArea, countItem)
        ' The formula text lists the same terms, in the same order, as the result on the next
        ' statement, with lengths in metres and areas in m².
        calcYDAreaFormula = RstrBuildChg + CTDbl(totalFaceArea / 1000 / 1000) _
                        + s86 + CTDbl(FaceArea / 1000 / 1000) _
                        + "-" + CTDbl((bottomlenght1 - bottomwidth2 + bottomlenght2 - bottomwidth1) / 1000) _
                        + HTjs + CTDbl(bottomheight / 1000) _
                        + s82 + CTDbl(killInterArea) _
                        + s146 + CTDbl(addInterArea)

        ' Example: faces 20,000,000 mm² with FaceArea 0, bottom lengths 3000-500+2000-500 = 4000
        ' and bottomheight 300 give 20 - 1.2 = 18.8 m², minus killInterArea and addInterArea,
        ' which are subtracted without scaling.
        calcYDAreaResult = ((totalFaceArea + FaceArea - (bottomlenght1 - bottomwidth2 + bottomlenght2 - bottomwidth1) * bottomheight) / 1000 / 1000) - (killInterArea + addInterArea)
        calcResult.formula = calcYDAreaFormula
        calcResult.result = calcYDAreaResult

        Dim collectionDedect As New Collection
        ' Runs only after calcResult is filled, because calcResult is passed in alongside the
        ' current element and type.
        GetDedectionsCheckContent(curEle, collectionDedect, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Adds volumes in m³ for the top, bottom, parapet and side-wall parts, each enabled by its own
    ''' rule key, and appends each part's formula to calcResult.
    ''' </summary>
    Private Sub CalcPcVol6(arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String,
                           isHaveTop As Boolean, toparea As Double, topheight As Double, bottomarea As Double, bottomheight As Double,
                           dzArea As Double, dzHeight As Double, calcYDVolFormula As String, calcYDVolResult As Double)
        Dim isCalcTop As Boolean = False
        Dim isCalcDw As Boolean = False
        Dim isCalcCKhd As Boolean = False
        Dim isCalcPcHd As Boolean = False
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("坡屋面-上面积") Then 'D2面积计算
                isCalcTop = True
            End If
            ' The bottom volume part is switched on by the lower-area rule key.
            If arrRule.Contains("坡屋面-下面积") Then
                isCalcDw = True
            End If
            If arrRule.Contains("坡屋面-侧壁面积") Then

            End If
            If arrRule.Contains("侧壁-洞口面积") Then
                isCalcCKhd = True
            End If
            If arrRule.Contains("女儿墙-洞口面积") Then
                isCalcPcHd = True
            End If
        End If
        If isHaveTop Then '坡屋面
            ' The top part assigns rather than appends, so it replaces any earlier formula and
            ' result; the parts below add to whatever calcResult holds. Example: 2,000,000 mm² by
            ' 150 mm gives 0.3 m³.
            If isCalcTop Then
                calcResult.formula = RstrBuildChg + CTDbl(toparea / 1000 / 1000) + HTjs + CTDbl(topheight / 1000) + RstrBuildChgE
                calcResult.result = toparea * topheight / 1000 / 1000 / 1000
            End If
        End If
        If isCalcDw Then
            calcResult.formula += RstrBuildChg + CTDbl(bottomarea / 1000 / 1000) + HTjs + CTDbl(bottomheight / 1000) + RstrBuildChgE
            calcResult.result += bottomarea * bottomheight / 1000 / 1000 / 1000
        End If
        If isCalcPcHd Then
            calcResult.formula += RstrBuildChg + CTDbl(dzArea / 1000 / 1000) + HTjs + CTDbl(dzHeight / 1000) + RstrBuildChgE
            calcResult.result += dzArea * dzHeight / 1000 / 1000 / 1000
        End If
        ' The side-wall formula and result are taken verbatim from the parameters and are not
        ' recomputed here.
        If isCalcCKhd Then
            calcResult.formula += s122 + calcYDVolFormula + RstrBuildChgE
            calcResult.result += calcYDVolResult
        End If
        ' A single trailing "+" left by the concatenation is trimmed so the formula does not end
        ' on an operator.
        If calcResult.formula IsNot Nothing AndAlso calcResult.formula.EndsWith("+") Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If
        Dim collectionDedect As New Collection
        GetDedectionsCheckContent(curEle, collectionDedect, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Volume in m³ of a wall run: total length times thickness times height, minus the volumes
    ''' returned by GetInterVol. Those volumes are in mm³, since the formula divides them by 1000
    ''' three times.
    ''' </summary>
    Private Sub CalcYdVol6(arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String,
                           ydSolid As Solid, a As Double, lenght1 As Double, ydLeftLenght As Double, ydRightLenght As Double,
                           wallply As Double, ydHeight As Double, calcYDVolFormula As String, calcYDVolResult As Double)
        Dim colPorF As Collection = Nothing
        Dim colTw As Collection = Nothing
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("墙面积-洞口面积") Then 'D5面积计算
                '墙面积要减去柱子
                colPorF = colPole
            End If

            If arrRule.Contains("墙面积-洞口面积(砌体墙)") Then 'D5面积计算
                '墙面积要减去砌体墙
                colTw = colTWall
            End If
        End If
        Dim killInterVol As Double = 0
        Dim addInterVol As Double = 0
        '要减去墙洞、杯口的面积
        GetInterVol(ydSolid, colPorF, colTw, killInterVol, addInterVol, countItem)


        ' The first term shows the combined length a*2 + lenght1 + ydLeftLenght + ydRightLenght in
        ' metres.
        calcYDVolFormula = RstrBuildChg + CTDbl(((a * 2 + lenght1) / 1000) + ((ydLeftLenght + ydRightLenght) / 1000)) _
                        + RstrBuildChg + CTDbl(wallply / 1000) _
                        + HTjs + CTDbl(ydHeight / 1000) _
                        + s84 + CTDbl(killInterVol / 1000 / 1000 / 1000) _
                        + s85 + CTDbl(addInterVol / 1000 / 1000 / 1000)
        ' Example: a=1000, lenght1=4000, left and right 500 each give 7000 mm; times 200 thickness
        ' and 1500 height gives 2,100,000,000 mm³, which is 2.1 m³ before deductions.
        calcYDVolResult = ((a * 2 + lenght1 + (ydLeftLenght + ydRightLenght)) * wallply * ydHeight - killInterVol - addInterVol) / 1000 / 1000 / 1000
        calcResult.formula = calcYDVolFormula
        calcResult.result = calcYDVolResult

        Dim collectionDedect As New Collection
        GetDedectionsCheckContent(curEle, collectionDedect, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Area counterpart of CalcPcVol6: each enabled part adds its area plus a length times a
    ''' height, converted from mm² to m².
    ''' </summary>
    Private Sub CalcPcArea6(arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String,
                            isHaveTop As Boolean, toparea As Double, toplenght2 As Double, topheight As Double, bottomarea As Double, bottomlenght2 As Double, bottomheight As Double,
                            lenght2 As Double, dzlenght2 As Double, dzHeight As Double, calcYDAreaFormula As String, calcYDAreaResult As Double)
        Dim isCalcTop As Boolean = False
        Dim isCalcDw As Boolean = False
        Dim isCalcCKhd As Boolean = False
        Dim isCalcPcHd As Boolean = False
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("坡屋面-上面积") Then 'D2面积计算
                isCalcTop = True
            End If
            If arrRule.Contains("坡屋面-下面积") Then
                isCalcDw = True
            End If
            If arrRule.Contains("坡屋面-侧壁面积") Then

            End If
            If arrRule.Contains("侧壁-洞口面积") Then
                isCalcCKhd = True
            End If
            If arrRule.Contains("女儿墙-洞口面积") Then
                isCalcPcHd = True
            End If
        End If
        If isHaveTop Then '坡屋面
            If isCalcTop Then
                calcResult.formula = RstrBuildChg + CTDbl(toparea / 1000 / 1000) + s42 + CTDbl(toplenght2 / 1000) + s43 + CTDbl(topheight / 1000) + RstrBuildChgE
                ' Example: toparea 3,000,000 mm² plus toplenght2 10000 times topheight 150
                ' (1,500,000) gives 4.5 m²; as with the volume version, this assignment resets
                ' formula and result.
                calcResult.result = (toparea + toplenght2 * topheight) / 1000 / 1000
            End If
        End If
        If isCalcDw Then
            calcResult.formula += RstrBuildChg + CTDbl(bottomarea / 1000 / 1000) + s42 + CTDbl(bottomlenght2 / 1000) + s43 + CTDbl(bottomheight / 1000) + RstrBuildChgE
            calcResult.result += (bottomarea + bottomlenght2 * bottomheight) / 1000 / 1000
        End If
        If isCalcPcHd Then
            ' Parapet part: the two lengths are summed and multiplied by dzHeight; the formula
            ' opens with a literal "((" before the lengths.
            calcResult.formula += "((" + CTDbl(lenght2 / 1000) + "+" + CTDbl(dzlenght2 / 1000) + ")" + HTjs + CTDbl(dzHeight / 1000) + RstrBuildChgE
            calcResult.result += (lenght2 + dzlenght2) * dzHeight / 1000 / 1000
        End If
        If isCalcCKhd Then
            calcResult.formula += s122 + calcYDAreaFormula + RstrBuildChgE
            calcResult.result += calcYDAreaResult
        End If
        If calcResult.formula IsNot Nothing AndAlso calcResult.formula.EndsWith("+") Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If
        Dim collectionDedect As New Collection
        GetDedectionsCheckContent(curEle, collectionDedect, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Two-sided wall area in m²: total length times 2 times height, plus an optional extra area,
    ''' minus a bottom strip, minus the GetInterArea amounts. Unlike CalcYdArea5, it derives the
    ''' area from dimensions, and the face list only feeds GetInterArea.
    ''' </summary>
    Private Sub CalcYdArea6(arrRule As ArrayList, ByRef calcResult As CalcResult, countItem As String,
                            listFace As List(Of Face), listAllFace As List(Of Face),
                            wallply As Double, ydHeight As Double, ydSolid As Solid,
                            a As Double, lenght1 As Double, ydLeftLenght As Double, ydRightLenght As Double, bottomheight As Double,
                            ByRef calcYDAreaFormula As String, ByRef calcYDAreaResult As Double)
        Dim colPorF As Collection = Nothing
        Dim colTW As Collection = Nothing
        Dim listF As List(Of Face) = listFace
        Dim FaceArea As Double = 0
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("墙面积-洞口面积") Then 'D5面积计算
                '墙面积要减去柱子
                colPorF = colPole
            End If

            If arrRule.Contains("墙面积-洞口面积(砌体墙)") Then 'D5面积计算
                '墙面积要减去砌体墙
                colTW = colTWall
            End If

            If arrRule.Contains("全墙面积-洞口面积") Then 'D5面积计算
                listF = listAllFace
                ' Thickness times height times 2, in mm².
                FaceArea = wallply * ydHeight * 2
            End If
        End If
        Dim killInterArea As Double = 0
        Dim addInterArea As Double = 0
        '要减去墙洞、杯口的面积
        GetInterArea(ydSolid, listF, colPorF, colTW, killInterArea, addInterArea, countItem)
        calcYDAreaFormula = s73 _
                            + CTDbl(((a * 2 + lenght1) / 1000) + ((ydLeftLenght + ydRightLenght) / 1000)) _
                            + HTjs + CTDbl(ydHeight / 1000) _
                            + s86 + CTDbl(FaceArea / 1000 / 1000) _
                            + "-" + CTDbl(((a * 2 + lenght1) / 1000)) _
                            + HTjs + CTDbl(bottomheight / 1000) + s82 + CTDbl(killInterArea) + s146 + CTDbl(addInterArea)
        ' Example: length 7000 mm and ydHeight 1500 give 21,000,000 mm². The bottom strip uses
        ' only a*2 + lenght1 (6000) times bottomheight 300, which is 1,800,000. That leaves 19.2
        ' m² before the intersection deductions.
        calcYDAreaResult = ((a * 2 + lenght1 + (ydLeftLenght + ydRightLenght)) * 2 * ydHeight + FaceArea - ((a * 2 + lenght1) * bottomheight)) / 1000 / 1000 - (killInterArea + addInterArea)
        calcResult.formula = calcYDAreaFormula
        calcResult.result = calcYDAreaResult

        Dim collectionDedect As New Collection
        GetDedectionsCheckContent(curEle, collectionDedect, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' GetAllMCDInterElems appends without clearing, so this reset is what keeps elements from an
    ''' earlier element out of the deductions.
    ''' </summary>
    Public Overrides Sub InitIntersectComponent() ' 初始化相交件
        colPole = New Collection
        colTWall = New Collection
    End Sub
    ''' <summary>
    ''' Fills colPole and colTWall from the elements found by GetAllIntersectElemInBox; if that
    ''' returns Nothing, nothing is added.
    ''' </summary>
    Private Sub GetAllMCDInterElems(doc As Document, mcd As Element) '获取与土方相交构件
        MemoryProperDataClass.GetComponentClassName(mcd, doc)
        Dim interElems As List(Of Element) = Intersect.GetAllIntersectElemInBox(doc, mcd, False, False, False)
        If Not interElems Is Nothing Then
            For Each elem As Element In interElems
                ' Compares integer ids so the element itself is never counted as intersecting
                ' itself.
                If elem.Id.IntegerValue <> mcd.Id.IntegerValue Then
                    Dim name As String = MemoryProperDataClass.GetComponentClassName(elem, elem.Document)
                    ' The three column class names go to colPole and "砌体墙" and "独立基础" go to
                    ' colTWall; "墙" and any unlisted name are ignored.
                    Select Case name
                        Case "砖柱工程量" : colPole.Add(elem)
                        Case "矩形柱工程量" : colPole.Add(elem)
                        Case "异形柱"
                            colPole.Add(elem)
                        Case "墙"
                        Case "砌体墙", "独立基础" : colTWall.Add(elem)
                    End Select
                End If
            Next
        End If
    End Sub

End Class
