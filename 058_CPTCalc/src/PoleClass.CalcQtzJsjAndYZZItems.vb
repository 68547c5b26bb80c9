' Computes quantity figures for a pole: perimeter length, cross-section area, side area and
' volumes. Each method writes a readable formula string and a numeric result into the ByRef
' calcResult. Every method branches on the shared strAreaType field: one branch measures length
' and width through CalcArea, one derives a radius from CurGraphy's area, one uses CurGraphy's own
' length or area, and any other value gives a fallback formula and a result of zero. Dimensions
' are divided by 1000 once per dimension, so areas are divided by 1000² and volumes by 1000³. The
' fields CurGraphy and height (and, for CalcQtzJsj, curEle and colFloor) must be set before these
' calls. Four of the methods end by passing a deduction collection and calcResult to
' GetDedectionsCheckContent.
Imports Autodesk.Revit.DB

Partial Public Class PoleClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Computes a side area as (perimeter + 3600) × height, minus an area gathered from overlapping
    ''' girders and boards. The gather call, the Select and the final check must run in this order,
    ''' because the first feeds both of the others.
    ''' </summary>
    Private Sub CalcQtzJsj(ByVal curFaceArr As FaceArray, ByVal zcHeight As Double, ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim floors As Collection = Nothing
        Dim deductions As New Collection
        Dim deductArea As Double = 0
        ' Floors take part in the gather only when arrRule contains the string returned by
        ' ol99ukmDA(4678). A Nothing or empty arrRule leaves floors as Nothing.
        If arrRule IsNot Nothing AndAlso arrRule.Count > 0 AndAlso arrRule.Contains(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4678)) Then
            floors = colFloor
        End If
        ' deductArea and deductions are passed in here and read afterwards. deductArea is
        ' subtracted in every shape branch, and deductions goes to the check step, so this call
        ' must come before the Select.
        GetPoleModuleOverGirderAndBoardArea(curEle, 0, floors, Nothing, Nothing, True, False, PubModule.CGCondition, Nothing, Nothing, deductArea, 0, 0, deductions)
        Select Case strAreaType
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368)
                Dim length As Double = 0
                Dim width As Double = 0
                CalcArea(CurGraphy, length, width, 0)
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27844) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13634) & CTDbl(width / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27860) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23660) & CTDbl(deductArea / 1000 / 1000)
                ' Worked example: length 600, width 400 and height 3000 give ((600 + 400) × 2 +
                ' 3600) × 3000 / 10^6 = 16.8, less deductArea / 10^6.
                calcResult.result = ((length + width) * 2 + 3600) * height / 1000 / 1000 - deductArea / 1000 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13376)
                ' The radius is recovered from the outline area as sqrt(area / π). For example, an
                ' area of about 282743 gives a radius of 300.
                Dim radius As Double = Math.Abs(Math.Sqrt(CurGraphy.CalcArea() / Math.PI))
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27994) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28010) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23660) & CTDbl(deductArea / 1000 / 1000)
                ' Radius 300 and height 3000 give (300 × 3.14 × 2 + 3600) × 3000 / 10^6 = (1884 +
                ' 3600) × 3000 / 10^6 = 16.452 before deductions.
                calcResult.result = (radius * 3.14 * 2 + 3600) * height / 1000 / 1000 - deductArea / 1000 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13384)
                ' CalcLen supplies the outline length directly, so this branch needs no
                ' length/width split.
                Dim perimeter As Double = CurGraphy.CalcLen()
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28182) & CTDbl(perimeter / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28200) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(23660) & CTDbl(deductArea / 1000 / 1000)
                calcResult.result = (perimeter + 3600) * height / 1000 / 1000 - deductArea / 1000 / 1000
            Case Else
                ' An unrecognised strAreaType gives a fixed fallback formula and a result of zero,
                ' but the deduction check below still runs with whatever the gather collected.
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
                calcResult.result = 0
        End Select
        ' Runs after the result is set, so the check sees the final formula and result.
        GetDedectionsCheckContent(curFaceArr, deductions, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Returns the outline perimeter divided by 1000, with no deductions and no check step. For
    ''' example, 600 by 400 gives (600 + 400) × 2 / 1000 = 2.
    ''' </summary>
    Private Sub CalcYZZLen(ByVal elem As Element, ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Select Case strAreaType
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368)
                Dim length As Double = 0
                Dim width As Double = 0
                CalcArea(CurGraphy, length, width, 0)
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13392) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13634) & CTDbl(width / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29428)
                calcResult.result = (length + width) * 2 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13376)
                ' Same radius recovery as the other methods, so these results agree with the
                ' section and volume figures for the same outline.
                Dim radius As Double = Math.Abs(Math.Sqrt(CurGraphy.CalcArea() / Math.PI))
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13572) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29440)
                ' Radius 300 gives 300 × 3.14 × 2 / 1000 = 1.884.
                calcResult.result = radius * 3.14 * 2 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13384)
                Dim perimeter As Double = CurGraphy.CalcLen()
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10172) & CTDbl(perimeter / 1000)
                calcResult.result = perimeter / 1000
            Case Else
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
                calcResult.result = 0
        End Select
    End Sub

    ''' <summary>
    ''' Returns the cross-section area divided by 1000². For example, 600 by 400 gives 0.24, and
    ''' radius 300 gives 300 × 300 × 3.14 / 10^6 = 0.2826.
    ''' </summary>
    Private Sub CalcYZZSectionArea(ByVal elem As Element, ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Select Case strAreaType
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368)
                Dim length As Double = 0
                Dim width As Double = 0
                CalcArea(CurGraphy, length, width, 0)
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10782) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13406) & CTDbl(width / 1000)
                calcResult.result = length * width / 1000 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13376)
                Dim radius As Double = Math.Abs(Math.Sqrt(CurGraphy.CalcArea() / Math.PI))
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13572) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13454) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29464)
                calcResult.result = radius * radius * 3.14 / 1000 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13384)
                ' Uses the outline's own area, so this branch is not limited to length times
                ' width.
                Dim area As Double = CurGraphy.CalcArea()
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) & CTDbl(area / 1000 / 1000)
                calcResult.result = area / 1000 / 1000
            Case Else
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
                calcResult.result = 0
        End Select
    End Sub

    ''' <summary>
    ''' The result is the solid's own volume. The formula text instead shows the outline extruded to
    ''' height, followed by that prism's volume minus the solid volume. deductions is never filled
    ''' here, so the check step gets an empty collection.
    ''' </summary>
    Private Sub CalcYZZVol(ByVal elem As Element, ByVal solid As Solid, ByVal arrRule As ArrayList, ByVal isAmountByShape As Boolean, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim deductions As New Collection
        Select Case strAreaType
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368)
                Dim length As Double = 0
                Dim width As Double = 0
                Dim solidVol, shapeVol As Double
                CalcArea(CurGraphy, length, width, 0)
                ' With isAmountByShape set, the length/width branch appends a remark and then a
                ' length remark built from the perimeter and floorParam.calcCondition.
                If isAmountByShape Then
                    Dim lenType As String
                    Dim perimeter As Double
                    lenType = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29344)
                    ' The perimeter is already scaled before it reaches GetLenInstanceRemark. For
                    ' example, 600 by 400 gives 2.
                    perimeter = (length + width) * 2 / 1000
                    calcResult.remark &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29362)
                    GetLenInstanceRemark(lenType, floorParam.calcCondition, perimeter, calcResult.remark)
                End If
                ' Revit's Solid.Volume is in cubic feet, and multiplying by 0.3048 three times
                ' converts it to cubic metres. For example, 10 ft³ becomes about 0.2832.
                solidVol = solid.Volume * 0.3048 * 0.3048 * 0.3048
                ' For example, 600 × 400 × 3000 / 10^9 = 0.72, so shapeVol is 0.72 minus solidVol.
                ' It only appears in the formula.
                shapeVol = length * width * height / 1000 / 1000 / 1000 - solidVol
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13392) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13406) & CTDbl(width / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29484) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29506) & CTDbl(shapeVol)
                calcResult.result = solidVol
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13376)
                Dim radius, solidVol, shapeVol As Double
                ' In this branch and the outline branch, isAmountByShape appends only one fixed
                ' remark. No length remark is built.
                If isAmountByShape Then
                    calcResult.remark &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29290)
                End If
                radius = Math.Abs(Math.Sqrt(CurGraphy.CalcArea() / Math.PI))
                solidVol = solid.Volume * 0.3048 * 0.3048 * 0.3048
                shapeVol = radius * radius * 3.14 * height / 1000 / 1000 / 1000 - solidVol
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13440) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13454) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29526) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29506) & CTDbl(shapeVol)
                calcResult.result = solidVol
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13384)
                Dim area, solidVol, shapeVol As Double
                If isAmountByShape Then
                    calcResult.remark &= btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29290)
                End If
                area = CurGraphy.CalcArea()
                solidVol = solid.Volume * 0.3048 * 0.3048 * 0.3048
                ' The outline area times height, divided by 1000³, gives the prism volume before
                ' the solid volume is taken off.
                shapeVol = area * height / 1000 / 1000 / 1000 - solidVol
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13502) & CTDbl(area / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29484) & CTDbl(height / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29506) & CTDbl(shapeVol)
                calcResult.result = solidVol
            Case Else
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
                calcResult.result = 0
        End Select
        GetDedectionsCheckContent(elem, deductions, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Computes the volume of a prism with the outline as its base, using the zjHeight argument in
    ''' place of the height field. For example, 600 × 400 × 500 / 10^9 = 0.12.
    ''' </summary>
    Private Sub CalcYZZZJVol(ByVal elem As Element, ByVal zjHeight As Double, ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim deductions As New Collection
        Select Case strAreaType
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368)
                Dim length As Double = 0
                Dim width As Double = 0
                CalcArea(CurGraphy, length, width, 0)
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(10782) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13406) & CTDbl(width / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29562) & CTDbl(zjHeight / 1000)
                calcResult.result = length * width * zjHeight / 1000 / 1000 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13376)
                Dim radius As Double = Math.Abs(Math.Sqrt(CurGraphy.CalcArea() / Math.PI))
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13572) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13454) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29584) & CTDbl(zjHeight / 1000)
                ' Radius 300 and zjHeight 500 give 300 × 300 × 3.14 × 500 / 10^9 = 0.1413.
                calcResult.result = radius * radius * 3.14 * zjHeight / 1000 / 1000 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13384)
                Dim area As Double = CurGraphy.CalcArea()
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(8356) & CTDbl(area / 1000 / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29562) & CTDbl(zjHeight / 1000)
                calcResult.result = area * zjHeight / 1000 / 1000 / 1000
            Case Else
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
                calcResult.result = 0
        End Select
        ' deductions is new and empty, so the check runs with nothing to deduct.
        GetDedectionsCheckContent(elem, deductions, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

    ''' <summary>
    ''' Computes a side area as perimeter × height, with no added 3600 and no deductArea, unlike
    ''' CalcQtzJsj. For example, 600 by 400 with height 3000 gives 2000 × 3000 / 10^6 = 6.
    ''' </summary>
    Private Sub CalcYZZArea(ByVal elem As Element, ByVal arrRule As ArrayList, ByRef calcResult As CptLib.CalcResult, ByVal countItem As String)
        Dim deductions As New Collection
        Select Case strAreaType
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13368)
                Dim length As Double = 0
                Dim width As Double = 0
                CalcArea(CurGraphy, length, width, 0)
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13392) & CTDbl(length / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13634) & CTDbl(width / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29620) & CTDbl(height / 1000)
                calcResult.result = (length + width) * 2 * height / 1000 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13376)
                Dim radius As Double = Math.Abs(Math.Sqrt(CurGraphy.CalcArea() / Math.PI))
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(27994) & CTDbl(radius / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29650) & CTDbl(height / 1000)
                ' Radius 300 and height 3000 give 300 × 3.14 × 2 × 3000 / 10^6 = 5.652.
                calcResult.result = radius * 3.14 * 2 * height / 1000 / 1000
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13384)
                Dim perimeter As Double = CurGraphy.CalcLen()
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(28182) & CTDbl(perimeter / 1000) & btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(29696) & CTDbl(height / 1000)
                calcResult.result = perimeter * height / 1000 / 1000
            Case Else
                calcResult.formula = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(13518)
                calcResult.result = 0
        End Select
        ' As in the volume methods, the collection passed here is empty.
        GetDedectionsCheckContent(elem, deductions, ElevationLib.MemoryProperDataClass.CurType, countItem, calcResult)
    End Sub

End Class
