' Computes quantity-takeoff formulas and values for a door or window element's parts: top, bottom,
' top slope, and a wall-band part (the "yd" part) measured against a solid. The CalcYd methods
' measure the yd solid, subtract intersections found by GetInterArea or GetInterVol, and return a
' formula string and value through ByRef parameters. The CalcPc methods then join the selected
' part terms, including a yd formula and value passed in, into one "*"-separated formula and
' summed result. Each method finishes by passing calcResult to GetDedectionsCheckContent with an
' empty collection, the current element and the current type.
Imports Autodesk.Revit.DB
Imports CommonLib.Util
Imports CommonLib.Data
Imports CptLib
Imports CptLib.Data
Imports CptLib.Elevation
Imports ElevationLib
Imports Func
Partial Public Class DoorWindowClass
    Inherits BaseGraphy

#Region "计算方法"
#Region "奇葩单位量及墙体面积计算"
    ''' <summary>
    ''' Builds an area formula and result for a part with a trapezoid-like top and bottom, a slope
    ''' band and an optional yd area. Only rule strings found in arrRule switch a term on, so an
    ''' empty or Nothing list adds no terms. The top term assigns formula and result, but every
    ''' later term appends with +=. If the top term is skipped, the remaining terms are added onto
    ''' whatever calcResult already held when passed in.
    ''' </summary>
    Private Sub CalcPcArea2(ByVal isHaveTop As Boolean, ByVal toplenght1 As Double, ByVal toplenght2 As Double, ByVal topwidth As Double, ByVal toplenght3 As Double, ByVal topheight As Double, ByVal bottomlenght1 As Double, ByVal bottomlenght2 As Double, ByVal bottomwidth As Double, ByVal bottomlenght3 As Double, ByVal bottomheight As Double, ByVal lenght1 As Double, ByVal lenght3 As Double, ByVal dzlenght11 As Double, ByVal dzlenght33 As Double, ByVal dzHeight As Double, ByVal calcYDAreaFormula As String, ByVal calcYDAreaResult As Double, ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String)
        ' Left empty and handed to GetDedectionsCheckContent at the end.
        Dim colDedec As New Collection

        Dim isHaveTopArea As Boolean = False
        Dim isHaveBottomArea As Boolean = False
        ' Set from "顶面体积" but not read anywhere in this method.
        Dim isHaveTopVol As Boolean = False
        Dim isHaveBottomVol As Boolean = False
        Dim isHaveDzArea As Boolean = False
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("顶面面积") Then
                isHaveTopArea = True
            End If
            If arrRule.Contains("底面面积") Then
                isHaveBottomArea = True
            End If
            If arrRule.Contains("顶面体积") Then
                isHaveTopVol = True
            End If
            If arrRule.Contains("底坡体积") Then
                isHaveBottomVol = True
            End If
            If arrRule.Contains("顶坡面积") Then
                isHaveDzArea = True
            End If
        End If
        ' Top area works from the result line rather than the text. For example, toplenght1=1000,
        ' toplenght2=500, topwidth=200, toplenght3=300 and topheight=100 give
        ' ((1500×200/2)+(1000+600)×100)/1000/1000 = 0.31.
        If isHaveTop = True Then
            If isHaveTopArea = True Then
                With calcResult
                    .formula = (CTDbl(toplenght1 / 1000) & "×(" & CTDbl(toplenght2 / 1000) & "+" & CTDbl(topwidth / 1000)) & ")÷2+(" & CTDbl(toplenght1 / 1000) & "+" & CTDbl(toplenght3 / 1000) & "×2)×" & CTDbl(topheight / 1000) & "*"
                    .result = ((toplenght1 + toplenght2) * topwidth / 2 + (toplenght1 + toplenght3 * 2) * topheight) / 1000 / 1000
                End With
            End If
        End If

        If isHaveBottomArea = True Then
            With calcResult
                .formula += (CTDbl(bottomlenght1 / 1000) & "×(" & CTDbl(bottomlenght2 / 1000) & "+" & CTDbl(bottomwidth / 1000)) & ")÷2+(" & CTDbl(bottomlenght1 / 1000) & "+" & CTDbl(bottomlenght3 / 1000) & "×2)×" & CTDbl(bottomheight / 1000) & "*"
                .result += ((bottomlenght1 + bottomlenght2) * bottomwidth / 2 + (bottomlenght1 + bottomlenght3 * 2) * bottomheight) / 1000 / 1000
            End With
        End If

        ' Slope band area is the perimeter-like sum lenght1+2·lenght3+dzlenght11+2·dzlenght33,
        ' times dzHeight, scaled by 1/1000 twice.
        If isHaveDzArea = True Then
            With calcResult
                .formula += "〖[" & CTDbl(lenght1 / 1000) & "+" & CTDbl(lenght3 / 1000) & "×2+" & CTDbl(dzlenght11 / 1000) & "+" & CTDbl(dzlenght33 / 1000) & "×2]〗×" & CTDbl(dzHeight / 1000) & "*"
                .result += (lenght1 + lenght3 * 2 + dzlenght11 + dzlenght33 * 2) * dzHeight / 1000 / 1000
            End With
        End If
        ' The "底坡体积" rule includes the yd area computed beforehand by CalcYdArea2. It is wrapped
        ' in brackets so its internal minus signs stay grouped in the text.
        If isHaveBottomVol = True Then
            With calcResult
                .formula += ("(" & calcYDAreaFormula & ")") & "*"
                .result += calcYDAreaResult
            End With
        End If

        ' Each term ends in "*" as a separator, so the trailing one is removed, e.g. "a*b*"
        ' becomes "a*b". The Nothing check covers the case where no term was added to an empty
        ' result.
        If calcResult.formula IsNot Nothing AndAlso calcResult.formula.EndsWith("*") Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If
        '计算扣减
        GetDedectionsCheckContent(curEle, colDedec, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Measures the yd band area and writes it to calcResult and to the ByRef formula and result
    ''' outputs. Those outputs have the shape that CalcPcArea2 and CalcPcArea3 take as
    ''' calcYDAreaFormula and calcYDAreaResult, so this must run first when the yd term is wanted.
    ''' Unlike the CalcPc methods, it overwrites calcResult rather than appending.
    ''' </summary>
    Private Sub CalcYdArea2(ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal listFace As List(Of Face), ByVal listAllFace As List(Of Face), ByVal wallply As Double,
                             ByVal ydHeight As Double, ByVal ydSolid As Solid, ByVal bottomlenght2 As Double, ByVal ydLeftLenght As Double, ByVal ydRightLenght As Double, ByVal bottomheight As Double, ByRef calcYDAreaFormula As String, ByRef calcYDAreaResult As Double)
        Dim colPole As Collection = Nothing
        Dim colTWall As Collection = Nothing
        Dim curListFace As List(Of Face) = listFace
        Dim exSize As Double = 0
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' Column and inner-wall collections are passed to GetInterArea only when their rules
            ' are present. Otherwise they stay Nothing.
            If arrRule.Contains("柱子扣体积") Then colPole = Me.colPole
            If arrRule.Contains("内墙扣体积") Then colTWall = Me.colTWall
            ' "墙面扣面积" widens the face set to every face and adds both wall-thickness ends. For
            ' example, wallply=200 and ydHeight=500 give exSize=200000, which adds 0.2 to the
            ' result.
            If arrRule.Contains("墙面扣面积") Then
                curListFace = listAllFace
                exSize = wallply * ydHeight * 2
            End If
        End If

        Dim offsetLDArea As Double = 0
        Dim offset As Double = 0
        ' The two offsets are subtracted after the 1/1000² scaling, so they are used at result
        ' scale as returned.
        GetInterArea(ydSolid, curListFace, colPole, colTWall, offsetLDArea, offset, countItem)

        calcYDAreaFormula = "[" & CTDbl(bottomlenght2 / 1000 + (ydLeftLenght + ydRightLenght) / 1000) & "×" & CTDbl(ydHeight / 1000) & "+" & CTDbl(exSize / 1000 / 1000) & "]-" & CTDbl(bottomlenght2 / 1000) & "×" & CTDbl(bottomheight / 1000) & "-" & CTDbl(offsetLDArea) & "-" & CTDbl(offset)
        ' Length is doubled in the result though not in the text. For example, bottomlenght2=1000,
        ' ydLeftLenght=200, ydRightLenght=300, ydHeight=500, exSize=0 and bottomheight=100 give
        ' (1500×2×500−1000×100)/1e6 = 1.4, minus both offsets.
        calcYDAreaResult = ((bottomlenght2 + (ydLeftLenght + ydRightLenght)) * 2 * ydHeight + exSize - bottomlenght2 * bottomheight) / 1000 / 1000 - (offsetLDArea + offset)
        calcResult.formula = calcYDAreaFormula
        calcResult.result = calcYDAreaResult
        '计算扣减
        Dim colDedec As New Collection
        GetDedectionsCheckContent(curEle, colDedec, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Builds a volume formula and result from the top and bottom prism terms, the doubled slope
    ''' box and an optional yd volume. It follows the same assign-then-append pattern as
    ''' CalcPcArea2.
    ''' </summary>
    Private Sub CalcPcVol3(ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal isHaveTop As Boolean, ByVal toplenght1 As Double, ByVal topwidth As Double, ByVal topheight As Double, ByVal bottomlenght1 As Double, ByVal bottomwidth As Double, ByVal bottomheight As Double, ByVal dzlenght2 As Double, ByVal dzWidth As Double, ByVal dzHeight As Double, ByVal calcYDVolFormula As String, ByVal calcYDVolResult As Double)
        Dim isHaveTopVol As Boolean = False
        Dim isHaveBottomVol As Boolean = False
        Dim isHaveDzVol As Boolean = False
        Dim isHaveDzArea As Boolean = False

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("顶面体积") Then
                isHaveTopVol = True
            End If
            ' In this method the bottom volume term is keyed to the "内墙扣体积" rule.
            If arrRule.Contains("内墙扣体积") Then
                isHaveBottomVol = True
            End If
            If arrRule.Contains("顶坡体积") Then
                isHaveDzVol = True
            End If
            ' "顶坡面积" here includes the yd volume passed in from CalcYdVol3.
            If arrRule.Contains("顶坡面积") Then
                isHaveDzArea = True
            End If
        End If
        ' Top volume is a triangle area times height. For example, toplenght1=1000, topwidth=200
        ' and topheight=300 give 1000×200/2×300/1e9 = 0.03.
        If isHaveTop = True Then
            If isHaveTopVol = True Then
                With calcResult
                    .formula = (CTDbl(toplenght1 / 1000) & "×" & CTDbl(topwidth / 1000) & "÷2×" & CTDbl(topheight / 1000)) & "*"
                    .result = ((toplenght1 * topwidth / 2) * topheight) / 1000 / 1000 / 1000
                End With
            End If
        End If

        If isHaveBottomVol = True Then
            With calcResult
                .formula += (CTDbl(bottomlenght1 / 1000) & "×" & CTDbl(bottomwidth / 1000) & "÷2×" & CTDbl(bottomheight / 1000)) & "*"
                .result += ((bottomlenght1 * bottomwidth / 2) * bottomheight) / 1000 / 1000 / 1000
            End With
        End If
        '顶坡体积
        If isHaveDzVol = True Then
            With calcResult
                .formula += (CTDbl(dzlenght2 * 2 / 1000) & "×" & CTDbl(dzWidth / 1000) & "×" & CTDbl(dzHeight / 1000)) & "*"
                .result += (dzlenght2 * 2 * dzWidth * dzHeight) / 1000 / 1000 / 1000
            End With
        End If
        If isHaveDzArea = True Then
            With calcResult
                .formula += ("(" & calcYDVolFormula & ")") & "*"
                .result += calcYDVolResult
            End With
        End If
        ' Drops the trailing "*" separator left by the last appended term.
        If calcResult.formula IsNot Nothing AndAlso calcResult.formula.EndsWith("*") Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If
        Dim colDedec As New Collection
        GetDedectionsCheckContent(curEle, colDedec, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Measures the yd band volume as length times wall thickness times height, less the pole and
    ''' inner-wall intersections from GetInterVol. It writes the value to calcResult and to ByRef
    ''' outputs matching CalcPcVol3's and CalcPcVol4's yd parameters.
    ''' </summary>
    Private Sub CalcYdVol3(ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal ydSolid As Solid, ByVal bottomlenght1 As Double, ByVal ydLeftLenght As Double, ByVal ydRightLenght As Double, ByVal wallply As Double, ByVal ydHeight As Double, ByRef calcYDVolFormula As String, ByRef calcYDVolResult As Double)
        Dim colPole As Collection = Nothing
        Dim colTWall As Collection = Nothing

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            ' Collections stay Nothing unless their rules are listed, so GetInterVol gets nothing
            ' to deduct for those categories.
            If arrRule.Contains("柱子扣体积") Then colPole = Me.colPole
            If arrRule.Contains("内墙扣体积") Then colTWall = Me.colTWall
        End If

        Dim offsetLDVol As Double = 0
        Dim offset As Double = 0
        GetInterVol(ydSolid, colPole, colTWall, offsetLDVol, offset, countItem)

        calcYDVolFormula = "[" & CTDbl(bottomlenght1 / 1000 + (ydLeftLenght + ydRightLenght) / 1000) & "×" & CTDbl(wallply / 1000) & "×" & CTDbl(ydHeight / 1000) & "]-" & CTDbl(offsetLDVol / 1000 / 1000 / 1000) & "-" & CTDbl(offset / 1000 / 1000 / 1000)
        ' Unlike the area version, the offsets here are subtracted before the 1/1000³ scaling. For
        ' example, lengths 1000+200+300 with wallply=200 and ydHeight=500 give 150,000,000/1e9 =
        ' 0.15, before offsets.
        calcYDVolResult = ((bottomlenght1 + (ydLeftLenght + ydRightLenght)) * wallply * ydHeight - offsetLDVol - offset) / 1000 / 1000 / 1000

        calcResult.formula = calcYDVolFormula
        calcResult.result = calcYDVolResult
        '计算扣减
        Dim colDedec As New Collection
        GetDedectionsCheckContent(curEle, colDedec, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Area counterpart of CalcPcVol3 for a part with triangular top and bottom faces, a slope band
    ''' and an optional yd area. The top term assigns formula and result, and the others append.
    ''' </summary>
    Private Sub CalcPcArea3(ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal isHaveTop As Boolean, ByVal toplenght1 As Double, ByVal toplenght2 As Double, ByVal topwidth As Double, ByVal topheight As Double, ByVal bottomlenght1 As Double, ByVal bottomwidth As Double, ByVal bottomlenght2 As Double, ByVal bottomheight As Double, ByVal lenght1 As Double, ByVal dzWidth As Double, ByVal dzHeight As Double, ByVal calcYDAreaFormula As String, ByVal calcYDAreaResult As Double)
        Dim colDedec As New Collection
        Dim isHaveTopArea As Boolean = False
        Dim isHaveBottomArea As Boolean = False
        Dim isHaveTopVol As Boolean = False
        Dim isHaveBottomVol As Boolean = False
        Dim isHaveDzArea As Boolean = False

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("顶面面积") Then
                isHaveTopArea = True
            End If
            If arrRule.Contains("底面面积") Then
                isHaveBottomArea = True
            End If
            If arrRule.Contains("顶面体积") Then
                isHaveTopVol = True
            End If
            If arrRule.Contains("底坡体积") Then
                isHaveBottomVol = True
            End If
            If arrRule.Contains("顶坡面积") Then
                isHaveDzArea = True
            End If
        End If
        ' Result is half base times width plus two side strips. For example, toplenght1=1000,
        ' topwidth=200, toplenght2=300 and topheight=100 give (100000+60000)/1e6 = 0.16.
        If isHaveTop = True Then
            If isHaveTopArea = True Then
                With calcResult
                    .formula = (CTDbl(toplenght1 / 1000) & "×" & CTDbl(topwidth / 1000) & "+2×(" & CTDbl(topwidth / 1000) & "+" & CTDbl(topheight / 1000)) & ")*"
                    .result = ((toplenght1 * topwidth / 2 + 2 * toplenght2 * topheight) / 1000 / 1000)
                End With
            End If
        End If

        If isHaveBottomArea = True Then
            With calcResult
                .formula += (CTDbl(bottomlenght1 / 1000) & "×" & CTDbl(bottomwidth / 1000) & "+2×(" & CTDbl(bottomwidth / 1000) & "+" & CTDbl(bottomheight / 1000) & ")") & "*"
                .result += (bottomlenght1 * bottomwidth / 2 + 2 * bottomlenght2 * bottomheight) / 1000 / 1000
            End With
        End If

        '顶坡
        If isHaveDzArea = True Then
            With calcResult
                .formula += "〖[" & CTDbl(lenght1 / 1000) & "+" & CTDbl(width / 1000) & "×2+" & CTDbl((lenght1 - dzWidth) / 1000) & "+" & CTDbl((width - dzWidth / 2) / 1000) & "×2]〗×" & CTDbl(dzHeight / 1000) & "*"
                .result += (lenght1 * 2 + width * 4 - 2 * dzWidth) * dzHeight / 1000 / 1000
            End With
        End If
        ' The "底坡体积" rule includes the yd area from CalcYdArea3, bracketed so its subtractions
        ' stay grouped.
        If isHaveBottomVol = True Then
            With calcResult
                .formula += ("(" & calcYDAreaFormula & ")") & "*"
                .result += calcYDAreaResult
            End With
        End If
        ' Removes the final "*" separator when at least one term was written.
        If calcResult.formula IsNot Nothing AndAlso calcResult.formula.EndsWith("*") Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If
        GetDedectionsCheckContent(curEle, colDedec, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub
    ''' <summary>
    ''' Same calculation as CalcYdArea2 but based on bottomlenght1. It overwrites calcResult and
    ''' fills the ByRef outputs used later by CalcPcArea3.
    ''' </summary>
    Private Sub CalcYdArea3(ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal listFace As List(Of Face), ByVal listAllFace As List(Of Face),
                             ByVal ydSolid As Solid, ByVal bottomlenght1 As Double, ByVal ydLeftLenght As Double, ByVal ydRightLenght As Double, ByVal ydHeight As Double, ByVal bottomheight As Double, ByVal wallply As Double, ByRef calcYDAreaFormula As String, ByRef calcYDAreaResult As Double)
        Dim colPole As Collection = Nothing
        Dim colTWall As Collection = Nothing
        Dim curListFace As List(Of Face) = listFace
        Dim exSize As Double = 0
        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("柱子扣体积") Then colPole = Me.colPole
            If arrRule.Contains("内墙扣体积") Then colTWall = Me.colTWall
            ' Adds both wall-thickness end strips when "墙面扣面积" is present, and measures against
            ' every face instead of the selected ones.
            If arrRule.Contains("墙面扣面积") Then
                curListFace = listAllFace
                exSize = wallply * ydHeight * 2
            End If
        End If

        Dim offsetLDArea As Double = 0
        Dim offset As Double = 0
        GetInterArea(ydSolid, curListFace, colPole, colTWall, offsetLDArea, offset, countItem)

        calcYDAreaFormula = "[" & CTDbl(bottomlenght1 / 1000 + (ydLeftLenght + ydRightLenght) / 1000) & "×" & CTDbl(ydHeight / 1000) & "+" & CTDbl(exSize / 1000 / 1000) & "]-" & CTDbl(bottomlenght1 / 1000) & "×" & CTDbl(bottomheight / 1000) & "-" & CTDbl(offsetLDArea) & "-" & CTDbl(offset)
        ' Example: bottomlenght1=800, sides 100+100, ydHeight=400, bottomheight=50 and no exSize
        ' give (1000×2×400−800×50)/1e6 = 0.76, minus the GetInterArea offsets.
        calcYDAreaResult = ((bottomlenght1 + (ydLeftLenght + ydRightLenght)) * 2 * ydHeight + exSize - bottomlenght1 * bottomheight) / 1000 / 1000 - (offsetLDArea + offset)
        calcResult.formula = calcYDAreaFormula
        calcResult.result = calcYDAreaResult
        '计算扣减
        Dim colDedec As New Collection
        GetDedectionsCheckContent(curEle, colDedec, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Volume calculation for box-shaped top, bottom and slope parts plus an optional yd volume.
    ''' Each term is length × width × height scaled by 1/1000³.
    ''' </summary>
    Private Sub CalcPcVol4(ByVal arrRule As ArrayList, ByRef calcResult As CalcResult, ByVal countItem As String, ByVal isHaveTop As Boolean, ByVal toplenght As Double, ByVal topwidth As Double, ByVal topheight As Double, ByVal bottomlenght As Double, ByVal bottomwidth As Double, ByVal bottomheight As Double, ByVal dzlenght As Double, ByVal dzWidth As Double, ByVal dzHeight As Double, ByVal calcYDVolFormula As String, ByVal calcYDVolResult As Double)
        Dim isHaveTopVol As Boolean = False
        Dim isHaveBottomVol As Boolean = False
        Dim isHaveDzVol As Boolean = False
        Dim isHaveDzArea As Boolean = False

        If Not arrRule Is Nothing AndAlso arrRule.Count > 0 Then
            If arrRule.Contains("顶面体积") Then
                isHaveTopVol = True
            End If
            ' As in CalcPcVol3, the bottom volume term is keyed to "内墙扣体积".
            If arrRule.Contains("内墙扣体积") Then
                isHaveBottomVol = True
            End If
            If arrRule.Contains("顶坡体积") Then
                isHaveDzVol = True
            End If
            If arrRule.Contains("顶坡面积") Then
                isHaveDzArea = True
            End If
        End If
        If isHaveTop = True Then
            If isHaveTopVol = True Then
                With calcResult
                    .formula = (CTDbl(toplenght / 1000) & "×" & CTDbl(topwidth / 1000) & "×" & CTDbl(topheight / 1000)) & "*"
                    ' For example, 1000×200×300/1e9 = 0.06.
                    .result = (toplenght * topwidth * topheight) / 1000 / 1000 / 1000
                End With
            End If
        End If

        If isHaveBottomVol = True Then
            With calcResult
                .formula += (CTDbl(bottomlenght / 1000) & "×" & CTDbl(bottomwidth / 1000) & "×" & CTDbl(bottomheight / 1000)) & "*"
                .result += (bottomlenght * bottomwidth * bottomheight) / 1000 / 1000 / 1000
            End With
        End If
        '顶坡体积
        If isHaveDzVol = True Then
            With calcResult
                .formula += (CTDbl(dzlenght / 1000) & "×" & CTDbl(dzWidth / 1000) & "×" & CTDbl(dzHeight / 1000)) & "*"
                .result += (dzlenght * dzWidth * dzHeight) / 1000 / 1000 / 1000
            End With
        End If
        ' "顶坡面积" includes the yd volume from CalcYdVol3.
        If isHaveDzArea = True Then
            With calcResult
                .formula += ("(" & calcYDVolFormula & ")") & "*"
                .result += calcYDVolResult
            End With
        End If
        ' Strips the last "*" so the joined formula has separators only between terms.
        If calcResult.formula IsNot Nothing AndAlso calcResult.formula.EndsWith("*") Then
            calcResult.formula = calcResult.formula.Substring(0, calcResult.formula.Length - 1)
        End If
        Dim colDedec As New Collection
        GetDedectionsCheckContent(curEle, colDedec, MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

#End Region
#End Region
End Class
