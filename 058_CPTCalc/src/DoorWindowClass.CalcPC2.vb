' Computes quantity results for one family instance, curEle, for each quantity name of the current
' type. It reads parameters M1 to M21, converts lengths from Revit's internal feet to millimetres,
' and derives spacings, hypotenuse lengths and trapezoid sizes from them. Each recognised name
' gets a CptLib.CalcResult with a display formula in metres and a numeric result, added to
' cptdeclist and allcptdeclist under that name. pc1high/pc2high and pc1Area/pc2Area carry values
' between loop iterations, so the order of names from GetClassnameCount decides which branch the
' rule-driven cases take. When isQDDERule is set, both collections go on to item, list and
' enterprise processing.
Imports System.Data.SQLite
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports ElevationLib
Partial Public Class DoorWindowClass
    Inherits BaseGraphy

#Region "算法"
    ''' <summary>
    ''' Runs entirely on the instance fields curEle and curValue and on
    ''' MemoryProperDataClass.CurType, which must already point at the element and type being
    ''' calculated; it returns nothing and leaves its results in the collections it passes to the
    ''' result routines at the end.
    ''' </summary>
    Private Sub CalcPC2()

        ' Only names in this list are calculated; a name that matches no Case below adds nothing
        ' to either collection.
        Dim cptnames As Collection = GetClassnameCount(MemoryProperDataClass.CurType) ' 工程量名称列表
        ' cptdeclist receives the result built from the formula rule and allcptdeclist the one
        ' built from the condition rule; when a case needs only one rule, the same CalcResult
        ' object goes into both.
        Dim cptdeclist As New Collection
        Dim allcptdeclist As New Collection
        ' Every measurement starts at 0, so a parameter missing from the element leaves its value
        ' at 0 in all later formulas rather than failing.
        Dim 若 As Double = 0
        Dim 若8 As Double = 0
        Dim 半径1 As Double = 0
        Dim 洞直径 As Double = 0
        Dim 洞直径2 As Double = 0
        Dim 正放大洞中心间距 As Double = 0
        Dim 正放小洞中心间距 As Double = 0
        Dim 半径2 As Double = 0
        Dim 洞中心高度 As Double = 0
        Dim 正放横向偏移距离 As Double = 0
        Dim 正放大洞偏转距离 As Double = 0
        Dim 正放中洞中心间距 As Double = 0
        Dim 半径3 As Double = 0
        Dim 洞中心高度1 As Double = 0
        Dim 正放中洞偏转距离 As Double = 0
        Dim 开启斜边 As Double = 0
        Dim 洞个数 As Double = 0
        Dim 洞宽度 As Double = 0
        Dim 正放小洞中心间距2 As Double = 0
        Dim 正放中洞中心间距2 As Double = 0
        Dim 半径4 As Double = 0
        Dim 正放大洞长宽 As Double = 0
        Dim 正放小洞长宽 As Double = 0
        Dim 洞起始高度 As Double = 0
        Dim 洞任意偏移距离 As Double = 0
        Dim 计算开启 As Boolean = False
        Dim 偏移角度 As Double = 0
        Dim 洞横放椭圆长 As Double = 0
        Dim 洞横放椭圆短 As Double = 0
        Dim 洞横放椭圆偏移距离 As Double = 0
        Dim 正放中梅花边距2 As Double = 0
        Dim 正放大梅花边距 As Double = 0
        Dim 正放小梅花边距2 As Double = 0

        Dim PCParam1 As Autodesk.Revit.DB.Parameter
        Dim PCParam2 As Autodesk.Revit.DB.Parameter
        Dim PCParam3 As Autodesk.Revit.DB.Parameter
        Dim PCParam4 As Autodesk.Revit.DB.Parameter
        Dim PCParam5 As Autodesk.Revit.DB.Parameter
        Dim PCParam6 As Autodesk.Revit.DB.Parameter
        Dim PCParam7 As Autodesk.Revit.DB.Parameter
        Dim PCParam8 As Autodesk.Revit.DB.Parameter
        Dim PCParam9 As Autodesk.Revit.DB.Parameter
        Dim PCParam10 As Autodesk.Revit.DB.Parameter
        Dim PCParam11 As Autodesk.Revit.DB.Parameter
        Dim PCParam12 As Autodesk.Revit.DB.Parameter
        Dim PCParam13 As Autodesk.Revit.DB.Parameter
        Dim PCParam14 As Autodesk.Revit.DB.Parameter
        Dim PCParam15 As Autodesk.Revit.DB.Parameter
        Dim PCParam16 As Autodesk.Revit.DB.Parameter
        Dim PCParam17 As Autodesk.Revit.DB.Parameter
        Dim PCParam18 As Autodesk.Revit.DB.Parameter
        ' Parameters are looked up by name; GetElemParameter returning Nothing simply skips the
        ' matching assignment below.
        PCParam1 = GetElemParameter(curEle, "M1")
        PCParam2 = GetElemParameter(curEle, "M2")
        PCParam3 = GetElemParameter(curEle, "M3")
        PCParam4 = GetElemParameter(curEle, "M4")
        PCParam5 = GetElemParameter(curEle, "M5")
        PCParam6 = GetElemParameter(curEle, "M6")
        PCParam7 = GetElemParameter(curEle, "M7")
        PCParam8 = GetElemParameter(curEle, "M8")
        PCParam9 = GetElemParameter(curEle, "M9")
        PCParam10 = GetElemParameter(curEle, "M10")
        PCParam11 = GetElemParameter(curEle, "M11")
        PCParam12 = GetElemParameter(curEle, "M12")
        PCParam13 = GetElemParameter(curEle, "M13")
        PCParam14 = GetElemParameter(curEle, "M14")
        PCParam15 = GetElemParameter(curEle, "M15")
        PCParam16 = GetElemParameter(curEle, "M16")
        PCParam17 = GetElemParameter(curEle, "M17")
        PCParam18 = GetElemParameter(curEle, "M18")
        ' Revit stores lengths in feet, and 304.8 converts them to millimetres; CInt then rounds
        ' to a whole millimetre, so 0.5 ft gives 152.4 and is stored as 152.
        If PCParam1 IsNot Nothing Then
            若 = CInt(PCParam1.AsDouble * 304.8)
        End If
        If PCParam2 IsNot Nothing Then
            若8 = CInt(PCParam2.AsDouble * 304.8)
        End If
        If PCParam3 IsNot Nothing Then
            洞直径 = CInt(PCParam3.AsDouble * 304.8)
        End If
        If PCParam4 IsNot Nothing Then
            洞直径2 = CInt(PCParam4.AsDouble * 304.8)
        End If
        If PCParam5 IsNot Nothing Then
            洞中心高度 = CInt(PCParam5.AsDouble * 304.8)
        End If
        If PCParam6 IsNot Nothing Then
            洞中心高度1 = CInt(PCParam6.AsDouble * 304.8)
        End If
        If PCParam7 IsNot Nothing Then
            洞宽度 = CInt(PCParam7.AsDouble * 304.8)
        End If
        If PCParam8 IsNot Nothing Then
            洞个数 = CInt(PCParam8.AsDouble * 304.8)
        End If
        If PCParam9 IsNot Nothing Then
            洞起始高度 = CInt(PCParam9.AsDouble * 304.8)
        End If
        If PCParam10 IsNot Nothing Then
            洞任意偏移距离 = CInt(PCParam10.AsDouble * 304.8)
        End If
        ' Any nonzero integer value turns on the 计算开启 branch; when it is off, several cases below
        ' leave their result untouched before adding it.
        If PCParam11 IsNot Nothing Then
            计算开启 = PCParam11.AsInteger() <> 0
        End If
        ' M13 to M18 skip the CInt rounding, so fractional millimetres survive: 0.5 ft stays
        ' 152.4.
        If PCParam13 IsNot Nothing Then
            洞横放椭圆长 = PCParam13.AsDouble * 304.8
        End If
        If PCParam14 IsNot Nothing Then
            洞横放椭圆短 = PCParam14.AsDouble * 304.8
        End If
        If PCParam15 IsNot Nothing Then
            洞横放椭圆偏移距离 = PCParam15.AsDouble * 304.8
        End If
        If PCParam16 IsNot Nothing Then
            正放中梅花边距2 = PCParam16.AsDouble * 304.8
        End If
        If PCParam17 IsNot Nothing Then
            正放大梅花边距 = PCParam17.AsDouble * 304.8
        End If
        If PCParam18 IsNot Nothing Then
            正放小梅花边距2 = PCParam18.AsDouble * 304.8
        End If
        ' M12 gets no 304.8 factor because it feeds Math.Sin and Math.Tan directly, which treat it
        ' as radians. In the derived values that follow, each spacing is a base width plus two
        ' margins: 若 = 200 and 正放大梅花边距 = 50 give 正放大洞中心间距 = 300. 半径1 to 半径3 are hypotenuses: 洞直径2
        ' = 300, 若 = 200 and 若8 = 1000 give 半径1 = √(300² + 400²) = 500.
        If PCParam12 IsNot Nothing Then
            ' 角度
            偏移角度 = PCParam12.AsDouble
        End If
        正放大洞中心间距 = 若 + 正放大梅花边距 * 2
        正放小洞中心间距 = 若8 + 正放小梅花边距2 * 2
        正放横向偏移距离 = 洞直径2 + 洞横放椭圆短
        正放大洞偏转距离 = 若 + 洞横放椭圆偏移距离 * 2
        正放中洞中心间距 = 若8 + 正放中梅花边距2 * 2
        正放中洞偏转距离 = 洞直径2 + 洞横放椭圆长

        ' 斜边计算
        半径1 = Math.Sqrt(Math.Pow(洞直径2, 2) + Math.Pow((若8 - 若) / 2, 2))
        半径2 = Math.Sqrt(Math.Pow(正放横向偏移距离, 2) + Math.Pow((正放小洞中心间距 - 正放大洞中心间距) / 2, 2))
        半径3 = Math.Sqrt(Math.Pow(正放中洞偏转距离, 2) + Math.Pow((正放中洞中心间距 - 正放大洞偏转距离) / 2, 2))

        ' With 偏移角度 at 0 (no M12, or M12 zero) Sin is 0, so both slant terms stay 0, like a
        ' missing parameter. Example: 洞个数 = 100 and 偏移角度 = π/6 give
        ' 100/0.5 - 100/0.577 ≈ 26.8 here and 200 on the next line.
        Dim 梯形斜边1 As Double = If(Math.Sin(偏移角度) <> 0, 洞个数 / (Math.Sin(偏移角度)) - 洞个数 / (Math.Tan(偏移角度)), 0)
        ' The following lines subtract the slant terms from 若 and 若8. Take 若 = 1000, 若8 = 1000,
        ' 洞个数 = 100 and an angle of π/6: 正放小洞中心间距2 ≈ 973.2, 正放中洞中心间距2 = 800, and 正放大洞长宽 = 若 − 2 ×
        ' 26.8 ≈ 946.4. These values use 洞个数 before the zero reset further down.
        Dim 梯形斜边2 As Double = If(Math.Sin(偏移角度) <> 0, 洞个数 / (Math.Sin(偏移角度)), 0)
        正放小洞中心间距2 = 若 - 梯形斜边1
        正放中洞中心间距2 = 若8 - 梯形斜边2
        半径4 = Math.Sqrt(Math.Pow(洞直径2 - 洞个数 / 2, 2) + Math.Pow((正放中洞中心间距2 - 正放小洞中心间距2) / 2, 2))
        正放大洞长宽 = 若 - 梯形斜边1 * 2
        正放小洞长宽 = Math.Sqrt(Math.Pow(洞直径2 - 洞个数, 2) + Math.Pow((正放中洞中心间距2 - 正放小洞中心间距2) / 2, 2))
        ' M19 to M21 are read separately. pc1Value scales the host width passed to GetYD, while
        ' pc2Value and pcValue3 go only to CalcYdVol2 and CalcYdArea2.
        Dim pc1Value As Double = 0
        Dim PCValue1 = GetElemParameter(curEle, "M19")
        If PCValue1 IsNot Nothing Then
            pc1Value = CTDbl(PCValue1.AsDouble * 304.8)
        End If
        Dim pc2Value As Double = 0
        Dim PCValue2 = GetElemParameter(curEle, "M20")
        If PCValue2 IsNot Nothing Then
            pc2Value = CTDbl(PCValue2.AsDouble * 304.8)
        End If
        Dim pcValue3 As Double = 0
        Dim PCParamValue3 = GetElemParameter(curEle, "M21")
        If PCParamValue3 IsNot Nothing Then
            pcValue3 = CTDbl(PCParamValue3.AsDouble * 304.8)
        End If

        ' These two lists are handed to GetYD and later to CalcYdArea2, so whatever GetYD puts in
        ' them is what the area calculation sees.
        Dim 正面面集 As New List(Of Face)
        Dim 侧面面集 As New List(Of Face)
        Dim HostWidth As Double = 0
        ' The cast throws if curEle is not a FamilyInstance. A missing host, or a host that is not
        ' a Wall, leaves HostWidth at 0, which zeroes the value passed to GetYD and the
        ' wall-thickness term of the 镜面采光井孔壁混凝土面积 formula.
        Dim hostEle As Element = CType(curEle, FamilyInstance).Host
        If hostEle IsNot Nothing AndAlso TypeOf hostEle Is Wall Then
            HostWidth = CType(hostEle, Wall).Width * 304.8
        End If
        ' The returned solid mp is shared by every CalcYdVol2 and CalcYdArea2 call in the loop.
        Dim mp As Solid = GetYD(curEle, HostWidth * pc1Value, 正面面集, 侧面面集)
        ' These pairs live outside the loop so a value written by one quantity name is still there
        ' when a later name is processed.
        Dim pc1Formula As String = ""
        Dim pc1high As Double = 0
        Dim pc1AreaFormula As String = ""
        Dim pc1Area As Double = 0
        Dim pc2Formula As String = ""
        Dim pc2high As Double = 0
        Dim pc2AreaFormula As String = ""
        Dim pc2Area As Double = 0

        ' 首先添加工程量中有的构件类型到工程量集合号
        OrderCountItem(cptnames)

        ' A zero count or a zero width clears both. With 洞个数 = 3 and 洞宽度 = 0, both become 0, and
        ' 开启斜边 reduces to 洞直径. 半径4 and 正放小洞长宽 were computed earlier and keep the unreset count.
        If 洞个数 = 0 OrElse 洞宽度 = 0 Then
            洞个数 = 0
            洞宽度 = 0
        End If
        开启斜边 = 洞宽度 + 洞直径
        ' The same type key that produced cptnames selects the user-defined rules in
        ' GetUserDefineRule.
        Dim entype As String = MemoryProperDataClass.CurType
        Dim preinstallhigh As String = String.Empty
        ' 13416 洞底高  13420 洞垂直高
        Dim preinstallchar As String = ""
        ' preinstallchar is built up by these calls and then copied into every result's
        ' characteristic, so it must be complete before the loop starts.
        AddCharacteristic(curEle, preinstallchar)
        ' Dividing by 1000 turns millimetres into metres, so 洞任意偏移距离 = 1500 is recorded as 1.5.
        AddCharacteristic("13416", CTDbl(洞任意偏移距离 / 1000), preinstallchar)
        AddCharacteristic("13420", CTDbl(洞起始高度 / 1000), preinstallchar)
        AddAnnotation(curEle, preinstallchar)
        ' A duplicate name would fail on the second Collection.Add, because each result is keyed
        ' by cptname.
        For Each cptname As String In cptnames
            ' Each name gets fresh result objects. newvalue2 is only filled and stored by the
            ' cases that split into formula and condition rules.
            Dim newvalue1 As New CptLib.CalcResult
            newvalue1.characteristic = preinstallchar
            newvalue1.remark = GetRemark(curEle, curValue.cptClass, cptname)
            Dim newvalue2 As New CptLib.CalcResult
            newvalue2.characteristic = preinstallchar
            newvalue2.remark = GetRemark(curEle, curValue.cptClass, cptname)
            Dim eleinfo As New Collection ' 存储一个工程量的一个构件无重复的所有扣减体和要迭代扣减的体
            Select Case cptname
                Case "混凝土梅花孔长度"
                    ' Length plus two hypotenuses times the hole size, converted mm² to m². With 若
                    ' = 200, 半径1 = 500 and 洞直径 = 100, the result is (200 + 1000) × 100 / 10⁶ =
                    ' 0.12.
                    newvalue1.formula = "(" & CTDbl(若 / 1000) & "+" & CTDbl(半径1 / 1000) & "*2)×" & CTDbl(洞直径 / 1000)
                    newvalue1.result = (若 + 半径1 * 2) * 洞直径 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "混凝土圆洞接触面积"
                    ' Product of the two values recorded above as characteristics 13416 and 13420,
                    ' converted to m².
                    newvalue1.formula = CTDbl(洞任意偏移距离 / 1000) & "×" & CTDbl(洞起始高度 / 1000)
                    newvalue1.result = 洞任意偏移距离 * 洞起始高度 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "镜面采光井孔壁混凝土接触面积"
                    ' A fixed quantity of 1 per element.
                    newvalue1.formula = "1"
                    newvalue1.result = 1
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "刨槽宽X刨槽长(正放洞垂直高度最大不超过当前层高)"
                    Dim xFormulaStrarray As ArrayList = Nothing
                    Dim xcondition As ArrayList = Nothing
                    ' pc1high and pc2high both start at 0, so the combined single-rule branch is
                    ' taken unless an earlier name has made them differ. The horizontal case below
                    ' keeps them equal on its own single-rule branch.
                    If GetUserDefineRule(entype, cptname, xFormulaStrarray, xcondition) AndAlso Math.Abs(pc2high - pc1high) < PRECISION Then
                        CalcPcVol2(计算开启, 正放大洞中心间距, 正放小洞中心间距, 正放横向偏移距离, 洞中心高度, 正放大洞偏转距离, 正放中洞中心间距, 正放中洞偏转距离, 洞中心高度1, 正放小洞中心间距2, 半径4, 洞个数, 洞宽度, pc1Formula, pc1high, xFormulaStrarray, newvalue1, cptname)
                        cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                        allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    Else
                        ' Two separate calculations: the formula rule fills newvalue1 and
                        ' pc1Formula/pc1high for cptdeclist, while the condition rule fills
                        ' newvalue2 and pc2Formula/pc2high for allcptdeclist.
                        CalcPcVol2(计算开启, 正放大洞中心间距, 正放小洞中心间距, 正放横向偏移距离, 洞中心高度, 正放大洞偏转距离, 正放中洞中心间距, 正放中洞偏转距离, 洞中心高度1, 正放小洞中心间距2, 半径4, 洞个数, 洞宽度, pc1Formula, pc1high, xFormulaStrarray, newvalue1, cptname)
                        CalcPcVol2(计算开启, 正放大洞中心间距, 正放小洞中心间距, 正放横向偏移距离, 洞中心高度, 正放大洞偏转距离, 正放中洞中心间距, 正放中洞偏转距离, 洞中心高度1, 正放小洞中心间距2, 半径4, 洞个数, 洞宽度, pc2Formula, pc2high, xcondition, newvalue2, cptname)
                        cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                        allcptdeclist.Add(newvalue2, cptname, Nothing, Nothing)
                    End If
                Case "混凝土孔洞内刨槽长X过孔体积(正放洞垂直高度最大不超过当前层高)"
                    ' A trapezoid with parallel sides 正放大洞中心间距 and 正放小洞中心间距 and height 正放横向偏移距离,
                    ' times 洞中心高度, converted mm³ to m³. When 计算开启 is off, the result is added
                    ' without being set here.
                    If 计算开启 Then
                        newvalue1.formula = "(" & CTDbl(正放大洞中心间距 / 1000) & "+" & CTDbl(正放小洞中心间距 / 1000) & ")×" & CTDbl(正放横向偏移距离 / 1000) & "/2×" & CTDbl(洞中心高度 / 1000)
                        newvalue1.result = (正放大洞中心间距 + 正放小洞中心间距) * 正放横向偏移距离 / 2 * 洞中心高度 / 1000 / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                ' Same trapezoid-times-height form as the case above, built from the vertical-hole
                ' values, and not gated by 计算开启.
                Case "混凝土孔洞内刨槽长X过孔体积(竖向洞垂直高度最大不超过当前层高)"
                    newvalue1.formula = "(" & CTDbl(正放大洞偏转距离 / 1000) & "+" & CTDbl(正放中洞中心间距 / 1000) & ")×" & CTDbl(正放中洞偏转距离 / 1000) & "/2×" & CTDbl(洞中心高度1 / 1000)
                    newvalue1.result = (正放大洞偏转距离 + 正放中洞中心间距) * 正放中洞偏转距离 / 2 * 洞中心高度1 / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                ' Sets no formula or result here before the deduction check and storage.
                Case "混凝土孔洞内刨槽长X过孔体积(其他洞)"
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "刨槽宽X刨槽长(横放洞垂直高度最大不超过当前层高)"
                    Dim xFormulaStrarray As ArrayList = Nothing
                    Dim xcondition As ArrayList = Nothing
                    If GetUserDefineRule(entype, cptname, xFormulaStrarray, xcondition) Then
                        ' Copying pc1 into pc2 keeps the two heights equal, which is exactly what
                        ' the PRECISION test in the 正放 case checks.
                        CalcYdVol2(mp, 正放中洞中心间距, pc2Value, pcValue3, HostWidth, pc1Value, xFormulaStrarray, newvalue1, pc1Formula, pc1high, cptname)
                        pc2Formula = pc1Formula
                        pc2high = pc1high
                        cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                        allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    Else
                        CalcYdVol2(mp, 正放中洞中心间距, pc2Value, pcValue3, HostWidth, pc1Value, xFormulaStrarray, newvalue1, pc1Formula, pc1high, cptname)
                        CalcYdVol2(mp, 正放中洞中心间距, pc2Value, pcValue3, HostWidth, pc1Value, xcondition, newvalue2, pc2Formula, pc2high, cptname)
                        cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                        allcptdeclist.Add(newvalue2, cptname, Nothing, Nothing)
                    End If
                Case "混凝土孔洞内刨槽长X过孔体积(横放洞垂直高度最大不超过当前层高)"
                    ' Appends to the fresh result: (正放小洞中心间距2 + 2 × 半径4) × 洞个数 × 洞宽度. Both 洞个数 and
                    ' 洞宽度 are already zeroed here if either was 0, which makes this term 0.
                    newvalue1.formula += "(" & CTDbl((正放小洞中心间距2 + 半径4 * 2) / 1000) & ")×" & CTDbl(洞个数 / 1000) & "×" & CTDbl(洞宽度 / 1000)
                    newvalue1.result += (正放小洞中心间距2 + 半径4 * 2) * 洞个数 * 洞宽度 / 1000 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "刨槽宽X刨槽长(小洞直径不能大于下水管壁厚)"
                    Dim xFormulaStrarray As ArrayList = Nothing
                    Dim xcondition As ArrayList = Nothing
                    ' Same pairing as the volume case, but on pc1Area/pc2Area. The 覆盖后竖向洞 case
                    ' keeps those two equal on its single-rule branch.
                    If GetUserDefineRule(entype, cptname, xFormulaStrarray, xcondition) AndAlso Math.Abs(pc2Area - pc1Area) < PRECISION Then
                        CalcPcArea2(计算开启, 正放大洞中心间距, 正放小洞中心间距, 正放横向偏移距离, 半径2, 洞中心高度, 正放大洞偏转距离, 正放中洞中心间距, 正放中洞偏转距离, 半径3, 洞中心高度1, 若, 半径1, 正放大洞长宽, 正放小洞长宽, 洞宽度, pc1AreaFormula, pc1Area, xFormulaStrarray, newvalue1, cptname)
                        cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                        allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    Else
                        CalcPcArea2(计算开启, 正放大洞中心间距, 正放小洞中心间距, 正放横向偏移距离, 半径2, 洞中心高度, 正放大洞偏转距离, 正放中洞中心间距, 正放中洞偏转距离, 半径3, 洞中心高度1, 若, 半径1, 正放大洞长宽, 正放小洞长宽, 洞宽度, pc1AreaFormula, pc1Area, xFormulaStrarray, newvalue1, cptname)
                        CalcPcArea2(计算开启, 正放大洞中心间距, 正放小洞中心间距, 正放横向偏移距离, 半径2, 洞中心高度, 正放大洞偏转距离, 正放中洞中心间距, 正放中洞偏转距离, 半径3, 洞中心高度1, 若, 半径1, 正放大洞长宽, 正放小洞长宽, 洞宽度, pc2AreaFormula, pc2Area, xcondition, newvalue2, cptname)
                        cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                        allcptdeclist.Add(newvalue2, cptname, Nothing, Nothing)
                    End If
                Case "混凝土孔洞内刨槽长X过孔面积(正放洞垂直高度最大不超过当前层高)"
                    ' Trapezoid area plus a strip of (正放大洞中心间距 + 2 × 半径2) by 洞中心高度, in m². It is
                    ' only set when 计算开启 is on.
                    If 计算开启 Then
                        newvalue1.formula = "(" & CTDbl(正放大洞中心间距 / 1000) & "+" & CTDbl(正放小洞中心间距 / 1000) & ")×" & CTDbl(正放横向偏移距离 / 1000) & "/2+(" & CTDbl(正放大洞中心间距 / 1000) & "+" & CTDbl(半径2 / 1000) & "*2)×" & CTDbl(洞中心高度 / 1000)
                        newvalue1.result = ((正放大洞中心间距 + 正放小洞中心间距) * 正放横向偏移距离 / 2 + (正放大洞中心间距 + 半径2 * 2) * 洞中心高度) / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "混凝土孔洞内刨槽长X过孔面积(竖向洞垂直高度最大不超过当前层高)"
                    ' Mirrors the previous case using the vertical-hole spacings, 半径3 and 洞中心高度1,
                    ' always computed.
                    newvalue1.formula = "(" & CTDbl(正放大洞偏转距离 / 1000) & "+" & CTDbl(正放中洞中心间距 / 1000) & ")×" & CTDbl(正放中洞偏转距离 / 1000) & "/2+(" & CTDbl(正放大洞偏转距离 / 1000) & "+" & CTDbl(半径3 / 1000) & "*2)×" & CTDbl(洞中心高度1 / 1000)
                    newvalue1.result = ((正放大洞偏转距离 + 正放中洞中心间距) * 正放中洞偏转距离 / 2 + (正放大洞偏转距离 + 半径3 * 2) * 洞中心高度1) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                ' Sets no formula or result here before the deduction check and storage.
                Case "混凝土孔洞内刨槽长X过孔面积(其他洞)"
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "刨槽宽X刨槽长(覆盖后竖向洞垂直高度最大不超过当前层高)"
                    Dim xFormulaStrarray As ArrayList = Nothing
                    Dim xcondition As ArrayList = Nothing
                    If GetUserDefineRule(entype, cptname, xFormulaStrarray, xcondition) Then
                        ' Copying pc1AreaFormula and pc1Area into the pc2 pair makes the area
                        ' PRECISION test in the 小洞直径 case pass on later iterations.
                        CalcYdArea2(xFormulaStrarray, newvalue1, cptname, 正面面集, 侧面面集, HostWidth, pc1Value, mp, 正放中洞中心间距, pc2Value, pcValue3, 洞中心高度1, pc1AreaFormula, pc1Area)
                        pc2AreaFormula = pc1AreaFormula
                        pc2Area = pc1Area
                        cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                        allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    Else
                        CalcYdArea2(xFormulaStrarray, newvalue1, cptname, 正面面集, 侧面面集, HostWidth, pc1Value, mp, 正放中洞中心间距, pc2Value, pcValue3, 洞中心高度1, pc1AreaFormula, pc1Area)
                        CalcYdArea2(xcondition, newvalue2, cptname, 正面面集, 侧面面集, HostWidth, pc1Value, mp, 正放中洞中心间距, pc2Value, pcValue3, 洞中心高度1, pc2AreaFormula, pc2Area)
                        cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                        allcptdeclist.Add(newvalue2, cptname, Nothing, Nothing)
                    End If
                Case "混凝土孔洞内刨槽长X过孔体积(覆盖后竖向洞垂直高度最大不超过当前层高)"
                    ' Appends to the fresh result. With 若 = 200, 半径1 = 500, 正放大洞长宽 = 946.4, 正放小洞长宽
                    ' = 100 and 洞宽度 = 50, this is (200 + 1000 + 946.4 + 200) × 50 / 10⁶ ≈ 0.117
                    ' m².
                    newvalue1.formula += "(" & CTDbl(若 / 1000) & "+" & CTDbl(半径1 / 1000) & "*2+" & CTDbl(正放大洞长宽 / 1000) & "+" & CTDbl(正放小洞长宽 / 1000) & "*2)×" & CTDbl(洞宽度 / 1000)
                    newvalue1.result += (若 + 半径1 * 2 + 正放大洞长宽 + 正放小洞长宽 * 2) * 洞宽度 / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "刨槽宽X刨槽长(正放和竖向洞重叠面,按小洞洞径算长度)"
                    ' Trapezoid with parallel sides 若 and 若8 and height 洞直径2. With 200, 1000 and
                    ' 300, this gives 1200 × 300 / 2 / 10⁶ = 0.18 m². It is only set when 计算开启 is
                    ' on.
                    If 计算开启 Then
                        newvalue1.formula = "(" & CTDbl(若 / 1000) & "+" & CTDbl(若8 / 1000) & ")×" & CTDbl(洞直径2 / 1000) & "/2"
                        newvalue1.result = (若 + 若8) * 洞直径2 / 2 / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "混凝土孔洞内刨槽长X过孔体积(横放洞垂直高度最大不超过当前层高)+混凝土孔洞内刨槽长X过孔体积(覆盖后竖向洞垂直高度最大不超过当前层高)"
                    ' The overlap trapezoid minus the strip (正放小洞中心间距2 + 2 × 半径4) × 洞个数. The strip
                    ' term uses the possibly reset 洞个数, and the result is not clamped, so it can
                    ' go negative.
                    newvalue1.formula = "(" & CTDbl(若 / 1000) & "+" & CTDbl(若8 / 1000) & ")×" & CTDbl(洞直径2 / 1000) & "/2-(" & CTDbl((正放小洞中心间距2 + 半径4 * 2) / 1000) & ")×" & CTDbl(洞个数 / 1000)
                    newvalue1.result = ((若 + 若8) * 洞直径2 / 2 - (正放小洞中心间距2 + 半径4 * 2) * 洞个数) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "刨槽宽X刨槽长(正放洞垂直高度最大不超过当前层高)+刨槽宽X刨槽长(覆盖后竖向洞垂直高度最大不超过当前层高)"
                    If 计算开启 Then
                        ' The 正放 trapezoid minus the overlap trapezoid, in m², only when 计算开启 is
                        ' on.
                        newvalue1.formula = "((" & CTDbl(正放大洞中心间距 / 1000) & "+" & CTDbl(正放小洞中心间距 / 1000) & ")×" & CTDbl(正放横向偏移距离 / 1000) & "/2-(" & CTDbl(若 / 1000) & "+" & CTDbl(若8 / 1000) & ")×" & CTDbl(洞直径2 / 1000) & "/2)"
                        newvalue1.result = ((正放大洞中心间距 + 正放小洞中心间距) * 正放横向偏移距离 / 2 - (若 + 若8) * 洞直径2 / 2) / 1000 / 1000
                    End If
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "混凝土孔洞内刨槽长X过孔体积(横放洞垂直高度最大不超过当前层高)+混凝土孔洞内刨槽长X过孔体积(覆盖后竖向洞垂直高度最大不超过当前层高)+混凝土梅花孔长度+混凝土孔洞内刨槽长X过孔体积(横放洞垂直高度最大不超过当前层高)"
                    ' The vertical-hole trapezoid minus the same overlap trapezoid, always
                    ' computed.
                    newvalue1.formula = "((" & CTDbl(正放大洞偏转距离 / 1000) & "+" & CTDbl(正放中洞中心间距 / 1000) & ")×" & CTDbl(正放中洞偏转距离 / 1000) & "/2-(" & CTDbl(若 / 1000) & "+" & CTDbl(若8 / 1000) & ")×" & CTDbl(洞直径2 / 1000) & "/2)"
                    newvalue1.result = ((正放大洞偏转距离 + 正放中洞中心间距) * 正放中洞偏转距离 / 2 - (若 + 若8) * 洞直径2 / 2) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "镜面采光井孔壁混凝土面积"
                    ' 若 × 开启斜边, minus the opening 洞任意偏移距离 × 洞起始高度, plus the opening perimeter
                    ' times HostWidth. With 1000 × 600 − 500 × 400 + (500 + 400) × 2 × 200 =
                    ' 760000, the result is 0.76 m².
                    newvalue1.formula = "(" & CTDbl(若 / 1000) & "×" & CTDbl(开启斜边 / 1000) & "-" & CTDbl(洞任意偏移距离 / 1000) & "×" & CTDbl(洞起始高度 / 1000) & "+(" & CTDbl(洞任意偏移距离 / 1000) & "+" & CTDbl(洞起始高度 / 1000) & ")×2×" & CTDbl(HostWidth / 1000) & ")"
                    newvalue1.result = (若 * 开启斜边 - 洞任意偏移距离 * 洞起始高度 + (洞任意偏移距离 + 洞起始高度) * 2 * HostWidth) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "混凝土孔洞内刨槽长X过孔面积(横放洞垂直高度最大不超过当前层高)"
                    ' Appends the two strip areas also used in the 正放 and 竖向 area cases, without
                    ' their trapezoid parts.
                    newvalue1.formula += "(" & CTDbl(正放大洞中心间距 / 1000) & "+" & CTDbl(半径2 / 1000) & "×2)×" & CTDbl(洞中心高度 / 1000) & "+(" & CTDbl(正放大洞偏转距离 / 1000) & "+" & CTDbl(半径3 / 1000) & "×2)×" & CTDbl(洞中心高度1 / 1000)
                    newvalue1.result += ((正放大洞中心间距 + 2 * 半径2) * 洞中心高度 + (正放大洞偏转距离 + 2 * 半径3) * 洞中心高度1) / 1000 / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                Case "镜面采光井孔壁长度"
                    ' Same length term as the 梅花孔 case, without the hole-size factor, so it is in
                    ' metres: 200 + 2 × 500 mm gives 1.2.
                    newvalue1.formula = CTDbl(若 / 1000) & "+" & CTDbl(半径1 / 1000) & "×2"
                    newvalue1.result = (若 + 半径1 * 2) / 1000
                    GetDedectionsCheckContent(curEle, eleinfo, MemoryProperDataClass.CurType, cptname, newvalue1)
                    cptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
                    allcptdeclist.Add(newvalue1, cptname, Nothing, Nothing)
            End Select
        Next
        ' Without isQDDERule, the results built in the loop are not passed on from here.
        If isQDDERule Then
            GetItemResult(cptdeclist, Mode.ZDYDE)
            GetItemResult(allcptdeclist, Mode.ZDYQD)
            GetQDResult(cptdeclist, allcptdeclist)
            GetEnterpriseResult(allcptdeclist)
        End If
    End Sub

#End Region
End Class
