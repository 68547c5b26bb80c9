' Models a line element whose cross section is either rectangular (矩形) or sized by Diameter, and
' turns it into quantity formula strings. The two Revit-element constructors register the combined
' fitting kinds this element accepts. ConnectingAccessType walks outward through connected
' fittings, filling AccessoriesList and building length terms. RulesOperationLength then builds a
' length formula from the element's own length plus selected fitting terms, and the RulesParameter
' methods reuse that length as the PartLong item from which area and steel-mass formulas are
' built. Section sizes are read from PropertyDic, where a missing or unparsable value falls back
' to 0, and a missing shape falls back to 矩形.
Imports Autodesk.Revit.DB
Imports AZPropertyOperation
Imports Autodesk.Revit.DB.Mechanical
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.Model


''' <summary>
''' 方管模型
''' </summary>
Friend Class FGLineFamily
    Inherits LineBaseFamily

    '方管类的截面形状
    Friend ReadOnly Property CrossSectionShape As String
        Get
            ' Read through the base property helper rather than PropertyDic. LongLength branches
            ' on this value, and so does RulesOperationLength through LongLength.
            Return Me.GetPropertyToString("CrossSectionShape")
        End Get
    End Property
    '方管类的截面周长
    Friend ReadOnly Property ShapePerimeter As Double
        Get
            ' Used in RulesOperationLength to decide which of two connected pipes is the larger
            ' one when a reducer is counted in Coefficient45 mode.
            Return Me.GetPropertyToDouble("ShapePerimeter")
        End Get
    End Property
    ''' <summary>
    ''' 获取构件长边的长度
    ''' </summary>
    Friend ReadOnly Property LongLength As Integer
        Get
            ' Only the exact text 矩形 counts as rectangular. Any other shape text, including empty,
            ' falls through to Diameter.
            If CrossSectionShape = "矩形" Then
                Dim propertyHeight As Integer = Me.GetPropertyToInteger("Height")
                Dim propertyWidth As Integer = Me.GetPropertyToInteger("Width")
                ' Picks the larger side. For example, Height 320 and Width 500 give 500. IIf
                ' returns Object, which is converted back to Integer on return.
                Return IIf(propertyHeight > propertyWidth, propertyHeight, propertyWidth)
            End If

            ' For a non-rectangular section the long side is the diameter. A parameter Size in
            ' RulesOperationLength is compared against this value.
            Return Me.GetPropertyToInteger("Diameter")
        End Get
    End Property
    ''' <summary>
    ''' Builds from a live Revit element, then registers the combined fitting kinds through
    ''' InitAccessTypeConne. The typeList later passed to ConnectingAccessType is matched against
    ''' kinds like these.
    ''' </summary>
    Sub New(ByVal elem As Autodesk.Revit.DB.Element, ByVal prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
        Dim accessoriesTypeList As New List(Of AccessoriesType)
        accessoriesTypeList.Add(AccessoriesType.大小头和三通)
        accessoriesTypeList.Add(AccessoriesType.大小头和四通)
        accessoriesTypeList.Add(AccessoriesType.大小头和弯头)
        accessoriesTypeList.Add(AccessoriesType.阀门)
        accessoriesTypeList.Add(AccessoriesType.侧接头)
        accessoriesTypeList.Add(AccessoriesType.大小头)
        accessoriesTypeList.Add(AccessoriesType.管帽)
        accessoriesTypeList.Add(AccessoriesType.直管)
        Me.InitAccessTypeConne(accessoriesTypeList)
    End Sub

    ''' <summary>
    ''' Same registration as the two-argument constructor, but starts from a caller-supplied
    ''' property dictionary. The rule methods read section sizes from that dictionary.
    ''' </summary>
    Sub New(ByVal elem As Autodesk.Revit.DB.Element, ByVal prop As AZPropertyOperation.BaseProperty, ByVal propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
        Dim accessoriesTypeList As New List(Of AccessoriesType)
        accessoriesTypeList.Add(AccessoriesType.大小头和三通)
        accessoriesTypeList.Add(AccessoriesType.大小头和四通)
        accessoriesTypeList.Add(AccessoriesType.大小头和弯头)
        accessoriesTypeList.Add(AccessoriesType.阀门)
        accessoriesTypeList.Add(AccessoriesType.侧接头)
        accessoriesTypeList.Add(AccessoriesType.大小头)
        accessoriesTypeList.Add(AccessoriesType.管帽)
        accessoriesTypeList.Add(AccessoriesType.直管)
        Me.InitAccessTypeConne(accessoriesTypeList)
    End Sub

    ''' <summary>
    ''' Builds from an element id string and a given length instead of a Revit element. It registers
    ''' no fitting kinds, which fits RulesParameterIncorporeity, since that method keys its results
    ''' on CurrElementId rather than CurrElement.
    ''' </summary>
    Friend Sub New(ByVal elemId As String, ByVal prop As AZPropertyOperation.BaseProperty, ByVal propertyDic As Dictionary(Of String, String), currLength As Double)
        MyBase.New(elemId, prop, propertyDic, currLength)
    End Sub

    ''' <summary>
    ''' 递归连接的配件并返回长度
    ''' </summary>
    Friend Overrides Function ConnectingAccessType(ByVal pipeElem As BasicsFamily, ByVal acceFamilyModel As AccessoriesFamily, ByVal typeList As List(Of AccessoriesType)) As Double
        ' Recursive walk. Each call returns the length collected for acceFamilyModel and
        ' everything reached through it, and appends the fittings it visits to
        ' pipeElem.AccessoriesList.
        Dim totalLength As Double = 0.0
        Dim connList As List(Of AccessoriesType)
        Dim typeUnit As New AccessoriesType
        ' typeUnit starts as the current fitting's kind. Inside the loop it is ORed with each
        ' non-pipe neighbour and never reset, so later neighbours are tested together with earlier
        ' ones.
        typeUnit = acceFamilyModel.AccessType
        ' The fitting's own length, measured against the element it hangs from, is the starting
        ' total.
        totalLength = acceFamilyModel.CalceAccessoriesLength(pipeElem)

        ' Records the fitting's own length term in its formula before any neighbour terms are
        ' appended. The returned string is not kept here.
        Dim rtnStr As String = acceFamilyModel.CumsumReturnsFormula(acceFamilyModel.CtpName, totalLength)
        Dim accessoriesUnit As AccessoriesFamily
        ' Fittings that cannot lead further contribute only their own length.
        If acceFamilyModel.IsCanConnectOther(acceFamilyModel.AccessType) Then
            Dim lengthCount As Double = 0.0
            For Each elem In acceFamilyModel.ConnectingElements
                ' Each connected element is wrapped as a fitting using this element's PropModel,
                ' so its kind can be classified.
                accessoriesUnit = New AccessoriesFamily(elem, PropModel)
                ' Straight pipe neighbours end the walk in that direction and add nothing.
                If accessoriesUnit.AccessType = AccessoriesType.管道类 Then
                    Continue For
                End If

                typeUnit = typeUnit Or accessoriesUnit.AccessType

                ' The narrowed type list is what the recursive call may still accept. This keeps
                ' deeper steps from matching the same combinations again.
                connList = FiltrateExcludeAccessType(typeUnit, typeList)
                ' The combined kind, current fitting plus neighbours so far, is allowed by
                ' typeList, so the walk continues into this neighbour.
                If IsExistAccessType(typeUnit, typeList) Then
                    ' For a transition fitting leading on, the fitting's formula term for
                    ' totalLength is swapped for a term with its plain Length. The running total
                    ' is reset to that Length before the neighbour's length is added.
                    If acceFamilyModel.IsTransitionConnectOther(typeUnit) Then
                        Dim oldReplaceFormula = ReturnsSingleFormula(acceFamilyModel.CtpName, totalLength, True)
                        Dim currReplaceFormula = ReturnsSingleFormula(acceFamilyModel.CtpName, acceFamilyModel.Length, True)
                        acceFamilyModel.ReplaceJSReturnsFormula(oldReplaceFormula, currReplaceFormula)
                        totalLength = totalLength - totalLength + acceFamilyModel.Length
                    End If
                    ' The recursion uses the current fitting as the parent, so deeper fittings are
                    ' added to this fitting's AccessoriesList, not the pipe's.
                    lengthCount = ConnectingAccessType(acceFamilyModel, accessoriesUnit, connList) '方管
                    pipeElem.AccessoriesList.Add(accessoriesUnit)
                    ' The neighbour's formula, filled during the recursive call, is appended to
                    ' the current fitting's formula so terms accumulate upward.
                    acceFamilyModel.CumsumReturnsFormula(accessoriesUnit.JSReturnsFormula)
                    totalLength = totalLength + lengthCount
                ElseIf typeUnit = AccessoriesType.大小头和设备 Then
                    Dim oldReplaceFormula = ReturnsSingleFormula(acceFamilyModel.CtpName, totalLength, True)
                    Dim currReplaceFormula = ReturnsSingleFormula(acceFamilyModel.CtpName, acceFamilyModel.Length, True)
                    acceFamilyModel.ReplaceJSReturnsFormula(oldReplaceFormula, currReplaceFormula)
                    pipeElem.AccessoriesList.Add(accessoriesUnit)
                    totalLength = totalLength - totalLength + acceFamilyModel.Length
                ElseIf accessoriesUnit.AccessType = AccessoriesType.阀门 Then
                    accessoriesUnit.CalceAccessoriesLength(acceFamilyModel)
                    pipeElem.AccessoriesList.Add(accessoriesUnit)
                End If
            Next
        End If
        Return totalLength

    End Function

    Friend Overrides Function RulesParameter1(ByVal rList As List(Of CalcuRulesModel), ByVal pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        ' Only rules and parameters for this element's specialty and CtpType take part. After
        ' filtering, an empty rule list may still trigger the fallback at the end.
        Dim rulesList As List(Of CalcuRulesModel) = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList
        Dim paramList As List(Of CalculationParametersModel) = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList

        Dim lengthResult As String = String.Empty
        Dim ffr As CalculationParametersModel = Nothing
        Dim lastLength As Double = 0.0
        Dim result As SingleRealityModel
        Dim allResult As New List(Of SingleRealityModel)
        ' Each CalcuItem produces at most one result, because the Any checks skip repeats. Area
        ' and mass items create PartLong first if it is missing, so PartLong always precedes the
        ' item that depends on it in the output.
        For Each rules In rulesList
            Select Case rules.CalcuItem
                Case CalcuItemEnum.PartLong
                    If allResult.Any(Function(x) x.ComputeItemName = CalcuItemEnum.PartLong) = False Then
                        ' The length formula is the line length with fitting adjustments, plus the
                        ' extra term from OtherAccessoriesList.
                        lengthResult = GetCalcuRuelesAndCalcuParametersResultLength(rules, paramList)
                        result = New SingleRealityModel(CurrElement.Id.IntegerValue, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.PartLong, PropertyDic)
                        result.Formula = lengthResult
                        allResult.Add(result)
                    End If
                Case CalcuItemEnum.ComputeArea '计算面积
                    If allResult.Any(Function(x) x.ComputeItemName = CalcuItemEnum.ComputeArea) = False Then
                        ' Area reuses the existing PartLong result. Its Quantity is placed into
                        ' the formula text below.
                        result = allResult.FirstOrDefault(Function(x) x.ComputeItemName = CalcuItemEnum.PartLong)
                        If result Is Nothing Then
                            lengthResult = GetCalcuRuelesAndCalcuParametersResultLength(rules, paramList)
                            result = New SingleRealityModel(CurrElement.Id.IntegerValue, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.PartLong, PropertyDic)
                            result.Formula = lengthResult
                            allResult.Add(result)
                        End If
                        Dim circumLength As Double = 0.0
                        ' Each size is parsed from PropertyDic and passed through ToMiUnit. A
                        ' missing key or unparsable text leaves 0. In this method the perimeter is
                        ' used as read, without the halving done for mass.
                        If PropertyDic.ContainsKey("ShapePerimeter") Then
                            Double.TryParse(PropertyDic.Item("ShapePerimeter"), circumLength)
                            circumLength = ToMiUnit(circumLength)
                        End If
                        Dim diameter As Double = 0.0
                        If PropertyDic.ContainsKey("Diameter") Then
                            Double.TryParse(PropertyDic.Item("Diameter"), diameter)
                            diameter = ToMiUnit(diameter)
                        End If
                        Dim width As Double = 0.0
                        If PropertyDic.ContainsKey("Width") Then
                            Double.TryParse(PropertyDic.Item("Width"), width)
                            width = ToMiUnit(width)
                        End If
                        Dim height As Double = 0.0
                        If PropertyDic.ContainsKey("Height") Then
                            Double.TryParse(PropertyDic.Item("Height"), height)
                            height = ToMiUnit(height)
                        End If
                        Dim shapeText As String = "矩形"
                        If PropertyDic.ContainsKey("CrossSectionShape") Then
                            shapeText = PropertyDic.Item("CrossSectionShape")
                        End If

                        If shapeText = "矩形" Then
                            ' The arguments are perimeter, height, width and PartLong Quantity.
                            ' For example, with converted values 1.3, 0.4, 0.25 and quantity 10,
                            ' the text is ((0.4+0.25-10*2)*1.3).
                            lengthResult = String.Format("(({1}+{2}-{3}*2)*{0})", circumLength, height, width, result.Quantity)
                        Else
                            ' For a non-rectangular section the text multiplies pi rounded to
                            ' 3.142 by the perimeter and the diameter.
                            lengthResult = String.Format("({0}*{1}*{2})", Math.Round(Math.PI, 3), circumLength, diameter, result.Quantity)
                        End If
                        result = New SingleRealityModel(CurrElement.Id.IntegerValue, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.ComputeArea, PropertyDic)
                        result.Formula = lengthResult
                        allResult.Add(result)
                    End If
                Case CalcuItemEnum.ComputeSteelMass '计算质量
                    If allResult.Any(Function(x) x.ComputeItemName = CalcuItemEnum.ComputeSteelMass) = False Then
                        result = allResult.FirstOrDefault(Function(x) x.ComputeItemName = CalcuItemEnum.PartLong)
                        If result Is Nothing Then
                            lengthResult = GetCalcuRuelesAndCalcuParametersResultLength(rules, paramList)
                            result = New SingleRealityModel(CurrElement.Id.IntegerValue, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.PartLong, PropertyDic)
                            result.Formula = lengthResult
                            allResult.Add(result)
                        End If

                        Dim circumLength As Double = 0.0
                        If PropertyDic.ContainsKey("ShapePerimeter") Then
                            Double.TryParse(PropertyDic.Item("ShapePerimeter"), circumLength)
                            ' When any of the rule's adjustments is Increase, the raw perimeter is
                            ' halved before unit conversion.
                            If rules.IncreaseAndDecreaseList.Any(Function(x) x = IncreaseAndDecreaseEnum.Increase) Then
                                circumLength = circumLength / 2
                            End If
                            circumLength = ToMiUnit(circumLength)
                        End If
                        Dim diameter As Double = 0.0
                        If PropertyDic.ContainsKey("Diameter") Then
                            Double.TryParse(PropertyDic.Item("Diameter"), diameter)
                            diameter = ToMiUnit(diameter)
                        End If
                        Dim width As Double = 0.0
                        If PropertyDic.ContainsKey("Width") Then
                            Double.TryParse(PropertyDic.Item("Width"), width)
                            width = ToMiUnit(width)
                        End If
                        Dim height As Double = 0.0
                        If PropertyDic.ContainsKey("Height") Then
                            Double.TryParse(PropertyDic.Item("Height"), height)
                            height = ToMiUnit(height)
                        End If
                        Dim shapeText As String = "矩形"
                        If PropertyDic.ContainsKey("CrossSectionShape") Then
                            shapeText = PropertyDic.Item("CrossSectionShape")
                        End If

                        If shapeText = "矩形" Then
                            ' Argument {3} is the PartLong Quantity and appears twice, and the
                            ' perimeter appears both as {0} and {4}. With H 0.4, W 0.25, Q 10, C
                            ' 1.3 the text is (((0.4+0.25-10*2)*2*10*1.3)*1.3).
                            lengthResult = String.Format("((({1}+{2}-{3}*2)*2*{3}*{0})*{4})", circumLength, height, width, result.Quantity, circumLength)
                        Else
                            ' The text is 3.142·C·D minus half of the same product, times the
                            ' quantity. Only the first four arguments appear in it.
                            lengthResult = String.Format("(({0}*{1}*{2}-{0}*{1}*{2}/2)*{3})", Math.Round(Math.PI, 3), circumLength, diameter, result.Quantity, circumLength)
                        End If
                        result = New SingleRealityModel(CurrElement.Id.IntegerValue, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.ComputeSteelMass, PropertyDic)
                        result.Formula = lengthResult
                        allResult.Add(result)
                    End If
                Case CalcuItemEnum.ComputePipeSteelMass
                    If allResult.Any(Function(x) x.ComputeItemName = CalcuItemEnum.ComputePipeSteelMass) = False Then
                        result = allResult.FirstOrDefault(Function(x) x.ComputeItemName = CalcuItemEnum.PartLong)
                        If result Is Nothing Then
                            lengthResult = GetCalcuRuelesAndCalcuParametersResultLength(rules, paramList)
                            result = New SingleRealityModel(CurrElement.Id.IntegerValue, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.PartLong, PropertyDic)
                            result.Formula = lengthResult
                            allResult.Add(result)
                        End If
                        Dim diameter As Double = 0.0
                        If PropertyDic.ContainsKey("Diameter") Then
                            Double.TryParse(PropertyDic.Item("Diameter"), diameter)
                            diameter = ToMiUnit(diameter)
                        End If
                        Dim width As Double = 0.0
                        If PropertyDic.ContainsKey("Width") Then
                            Double.TryParse(PropertyDic.Item("Width"), width)
                            width = ToMiUnit(width)
                        End If
                        Dim height As Double = 0.0
                        If PropertyDic.ContainsKey("Height") Then
                            Double.TryParse(PropertyDic.Item("Height"), height)
                            height = ToMiUnit(height)
                        End If
                        Dim shapeText As String = "矩形"
                        If PropertyDic.ContainsKey("CrossSectionShape") Then
                            shapeText = PropertyDic.Item("CrossSectionShape")
                        End If
                        If shapeText = "矩形" Then
                            ' The text uses the literal token pi rather than a number, followed by
                            ' quantity, width and height.
                            lengthResult = String.Format("pi*{2}*{1}*{0}", height, width, result.Quantity)
                        Else
                            ' Here {4} is height, {0} is 3.142 and {2} is quantity. For example, H
                            ' 0.4, D 0.2, W 0.3, Q 10 gives
                            ' 0.4*2*((3.142/2+0.2)*10+(3.142/2+0.3)*10).
                            lengthResult = String.Format("{4}*2*(({0}/2+{1})*{2}+({0}/2+{3})*{2})", Math.Round(Math.PI, 3), diameter, result.Quantity, width, height)
                        End If
                        result = New SingleRealityModel(CurrElement.Id.IntegerValue, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.ComputePipeSteelMass, PropertyDic)
                        result.Formula = lengthResult
                        allResult.Add(result)
                    End If
                ' These two items produce no entry in this method.
                Case CalcuItemEnum.PartStationLong
                Case CalcuItemEnum.PartStationNum
            End Select
        Next

        ' With no matching rules but some matching parameters, a synthetic PartLong rule marked
        ' Original still yields a plain length result.
        If rulesList.Count = 0 AndAlso paramList.Count > 0 Then
            Dim rules As New CalcuRulesModel With {.CalcuItem = CalcuItemEnum.PartLong, .ChangeValue = "Original"}
            If allResult.Any(Function(x) x.ComputeItemName = CalcuItemEnum.PartLong) = False Then
                lengthResult = GetCalcuRuelesAndCalcuParametersResultLength(rules, paramList)
                result = New SingleRealityModel(CurrElement.Id.IntegerValue, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.PartLong, PropertyDic)
                result.Formula = lengthResult
                allResult.Add(result)
            End If
        End If

        Return allResult
    End Function

    ''' <summary>
    ''' Unlike RulesParameter1, the rules and parameters are used unfiltered. Each result carries
    ''' both the formula text and its evaluated value from ReplaceAndCompute, and derived items
    ''' embed the evaluated PartLong value.
    ''' </summary>
    Friend Overrides Function RulesParameter(ByVal rList As List(Of CalcuRulesModel), ByVal pList As List(Of CalculationParametersModel)) As List(Of Model.CalcuRulesFormula)
        Dim lengthResult As String = String.Empty
        Dim ffr As CalculationParametersModel = Nothing
        Dim lastLength As Double = 0.0
        Dim result As CalcuRulesFormula
        Dim allResult As New List(Of CalcuRulesFormula)
        ' Same composition as GetCalcuRuelesAndCalcuParametersResultLength, but it uses the
        ' unfiltered pList passed to this method.
        Dim getResultLength As Func(Of CalcuRulesModel, String) = Function(item As CalcuRulesModel)
                                                                      Dim resultStr As String = RulesOperationLength(item, pList)
                                                                      resultStr = CumsumReturnsFormula(resultStr, OtherAccessoriesCalculationParametersToString(OtherAccessoriesList, pList))
                                                                      Return resultStr
                                                                  End Function
        For Each rules In rList
            Select Case rules.CalcuItem
                Case CalcuItemEnum.PartLong
                    If allResult.Any(Function(x) x.ItemName = CalcuItemEnum.PartLong) = False Then
                        lengthResult = getResultLength(rules)
                        allResult.Add(New Model.CalcuRulesFormula With {.ItemName = CalcuItemEnum.PartLong, .FormulaString = lengthResult, .FormulaValue = ReplaceAndCompute(lengthResult)})
                    End If
                Case CalcuItemEnum.ComputeArea  '计算面积
                    If allResult.Any(Function(x) x.ItemName = CalcuItemEnum.ComputeArea) = False Then
                        result = allResult.FirstOrDefault(Function(x) x.ItemName = CalcuItemEnum.PartLong)
                        If result Is Nothing Then
                            lengthResult = getResultLength(rules)
                            result = New Model.CalcuRulesFormula With {.ItemName = CalcuItemEnum.PartLong, .FormulaString = lengthResult, .FormulaValue = ReplaceAndCompute(lengthResult)}
                            allResult.Add(result)
                        End If

                        Dim circumLength As Double = 0.0
                        If PropertyDic.ContainsKey("ShapePerimeter") Then
                            Double.TryParse(PropertyDic.Item("ShapePerimeter"), circumLength)
                            ' In this method the area branch also halves the raw perimeter when an
                            ' Increase adjustment is present.
                            If rules.IncreaseAndDecreaseList.Any(Function(x) x = IncreaseAndDecreaseEnum.Increase) Then
                                circumLength = circumLength / 2
                            End If
                            circumLength = ToMiUnit(circumLength)
                        End If

                        Dim diameter As Double = 0.0
                        If PropertyDic.ContainsKey("Diameter") Then
                            Double.TryParse(PropertyDic.Item("Diameter"), diameter)
                            diameter = ToMiUnit(diameter)
                        End If
                        Dim width As Double = 0.0
                        If PropertyDic.ContainsKey("Width") Then
                            Double.TryParse(PropertyDic.Item("Width"), width)
                            width = ToMiUnit(width)
                        End If
                        Dim height As Double = 0.0
                        If PropertyDic.ContainsKey("Height") Then
                            Double.TryParse(PropertyDic.Item("Height"), height)
                            height = ToMiUnit(height)
                        End If
                        Dim shapeText As String = "矩形"
                        If PropertyDic.ContainsKey("CrossSectionShape") Then
                            shapeText = PropertyDic.Item("CrossSectionShape")
                        End If

                        If shapeText = "矩形" Then
                            ' The evaluated PartLong value, not a Quantity, fills {3}. The
                            ' computed area is rounded to 3 decimals.
                            lengthResult = String.Format("(({1}+{2}-{3}*2)*{0})", circumLength, height, width, result.FormulaValue)
                        Else
                            lengthResult = String.Format("({0}*{1}*{2})", Math.Round(Math.PI, 3), circumLength, diameter, result.FormulaValue)
                        End If
                        allResult.Add(New Model.CalcuRulesFormula With {.ItemName = CalcuItemEnum.ComputeArea, .FormulaString = lengthResult, .FormulaValue = Math.Round(ReplaceAndCompute(lengthResult), 3)})
                    End If
                Case CalcuItemEnum.ComputePipeSteelMass
                    ' No Any check guards this item, so each ComputePipeSteelMass rule in rList
                    ' appends its own entry. PartLong is still created only once.
                    result = allResult.FirstOrDefault(Function(x) x.ItemName = CalcuItemEnum.PartLong)
                    If result Is Nothing Then
                        lengthResult = getResultLength(rules)
                        result = New Model.CalcuRulesFormula With {.ItemName = CalcuItemEnum.PartLong, .FormulaString = lengthResult, .FormulaValue = ReplaceAndCompute(lengthResult)}
                        allResult.Add(result)
                    End If
                    Dim diameter As Double = 0.0
                    If PropertyDic.ContainsKey("Diameter") Then
                        Double.TryParse(PropertyDic.Item("Diameter"), diameter)
                        diameter = ToMiUnit(diameter)
                    End If
                    Dim width As Double = 0.0
                    If PropertyDic.ContainsKey("Width") Then
                        Double.TryParse(PropertyDic.Item("Width"), width)
                        width = ToMiUnit(width)
                    End If
                    Dim height As Double = 0.0
                    If PropertyDic.ContainsKey("Height") Then
                        Double.TryParse(PropertyDic.Item("Height"), height)
                        height = ToMiUnit(height)
                    End If
                    Dim shapeText As String = "矩形"
                    If PropertyDic.ContainsKey("CrossSectionShape") Then
                        shapeText = PropertyDic.Item("CrossSectionShape")
                    End If
                    If shapeText = "矩形" Then
                        lengthResult = String.Format("pi*{2}*{1}*{0}", height, width, result.FormulaValue)
                    Else
                        lengthResult = String.Format("{4}*2*(({0}/2+{1})*{2}+({0}/2+{3})*{2})", Math.Round(Math.PI, 3), diameter, result.FormulaValue, width, height)
                    End If
                    ' The mass value is evaluated from the formula text and rounded to 3 decimals.
                    allResult.Add(New Model.CalcuRulesFormula With {.ItemName = CalcuItemEnum.ComputePipeSteelMass, .FormulaString = lengthResult, .FormulaValue = Math.Round(ReplaceAndCompute(lengthResult), 3)})
            End Select
        Next

        ' Same fallback as RulesParameter1. Only when rList is empty and pList is not is a plain
        ' PartLong produced.
        If rList.Count = 0 AndAlso pList.Count > 0 Then
            Dim rules As New CalcuRulesModel With {.CalcuItem = CalcuItemEnum.PartLong, .ChangeValue = "Original"}
            If allResult.Any(Function(x) x.ItemName = CalcuItemEnum.PartLong) = False Then
                lengthResult = getResultLength(rules)
                result = New CalcuRulesFormula With {.ItemName = CalcuItemEnum.PartLong, .FormulaString = lengthResult, .FormulaValue = ReplaceAndCompute(lengthResult)}
                allResult.Add(result)
            End If
        End If
        Return allResult
    End Function

    Friend Overrides Function RulesParameterIncorporeity(ByVal rList As List(Of CalcuRulesModel), ByVal pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        ' Same filtering as RulesParameter1, but results carry IsIncorporeity and are keyed by
        ' CurrElementId, so this suits elements built from an id string.
        Dim rulesList As List(Of CalcuRulesModel) = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList
        Dim paramList As List(Of CalculationParametersModel) = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList

        Dim lengthResult As String = String.Empty
        Dim ffr As CalculationParametersModel = Nothing
        Dim lastLength As Double = 0.0
        Dim result As SingleRealityModel
        Dim allResult As New List(Of SingleRealityModel)
        For Each rules In rulesList
            Select Case rules.CalcuItem
                Case CalcuItemEnum.PartLong
                    If allResult.Any(Function(x) x.ComputeItemName = CalcuItemEnum.PartLong) = False Then
                        ' PartLong here is just the line's own length term, with no fitting
                        ' adjustments.
                        lengthResult = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        result = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.PartLong, PropertyDic, IsIncorporeity)
                        result.Formula = lengthResult
                        allResult.Add(result)
                    End If
                Case CalcuItemEnum.ComputeArea '计算面积
                    If allResult.Any(Function(x) x.ComputeItemName = CalcuItemEnum.ComputeArea) = False Then
                        result = allResult.FirstOrDefault(Function(x) x.ComputeItemName = CalcuItemEnum.PartLong)
                        If result Is Nothing Then
                            ' If area comes before any PartLong rule, the length falls back to the
                            ' fitting-adjusted formula instead of the plain length used above.
                            lengthResult = GetCalcuRuelesAndCalcuParametersResultLength(rules, paramList)
                            result = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.PartLong, PropertyDic, IsIncorporeity)
                            result.Formula = lengthResult
                            allResult.Add(result)
                        End If
                        Dim circumLength As Double = 0.0
                        If PropertyDic.ContainsKey("ShapePerimeter") Then
                            Double.TryParse(PropertyDic.Item("ShapePerimeter"), circumLength)
                            If rules.IncreaseAndDecreaseList.Any(Function(x) x = IncreaseAndDecreaseEnum.Increase) Then
                                circumLength = circumLength / 2
                            End If
                            circumLength = ToMiUnit(circumLength)
                        End If
                        Dim diameter As Double = 0.0
                        If PropertyDic.ContainsKey("Diameter") Then
                            Double.TryParse(PropertyDic.Item("Diameter"), diameter)
                            diameter = ToMiUnit(diameter)
                        End If
                        Dim width As Double = 0.0
                        If PropertyDic.ContainsKey("Width") Then
                            Double.TryParse(PropertyDic.Item("Width"), width)
                            width = ToMiUnit(width)
                        End If
                        Dim height As Double = 0.0
                        If PropertyDic.ContainsKey("Height") Then
                            Double.TryParse(PropertyDic.Item("Height"), height)
                            height = ToMiUnit(height)
                        End If
                        Dim shapeText As String = "矩形"
                        If PropertyDic.ContainsKey("CrossSectionShape") Then
                            shapeText = PropertyDic.Item("CrossSectionShape")
                        End If

                        If shapeText = "矩形" Then
                            lengthResult = String.Format("(({1}+{2}-{3}*2)*{0})", circumLength, height, width, result.Quantity)
                        Else
                            lengthResult = String.Format("({0}*{1}*{2})", Math.Round(Math.PI, 3), circumLength, diameter, result.Quantity)
                        End If
                        result = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.ComputeArea, PropertyDic, IsIncorporeity)
                        result.Formula = lengthResult
                        allResult.Add(result)
                    End If
                ' As in RulesParameter, repeated ComputePipeSteelMass rules each add an entry.
                ' There is no fallback PartLong after the loop in this method.
                Case CalcuItemEnum.ComputePipeSteelMass
                    result = allResult.FirstOrDefault(Function(x) x.ComputeItemName = CalcuItemEnum.PartLong)
                    If result Is Nothing Then
                        lengthResult = GetCalcuRuelesAndCalcuParametersResultLength(rules, paramList)
                        result = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.PartLong, PropertyDic, IsIncorporeity)
                        result.Formula = lengthResult
                        allResult.Add(result)
                    End If

                    Dim diameter As Double = 0.0
                    If PropertyDic.ContainsKey("Diameter") Then
                        Double.TryParse(PropertyDic.Item("Diameter"), diameter)
                        diameter = ToMiUnit(diameter)
                    End If
                    Dim width As Double = 0.0
                    If PropertyDic.ContainsKey("Width") Then
                        Double.TryParse(PropertyDic.Item("Width"), width)
                        width = ToMiUnit(width)
                    End If
                    Dim height As Double = 0.0
                    If PropertyDic.ContainsKey("Height") Then
                        Double.TryParse(PropertyDic.Item("Height"), height)
                        height = ToMiUnit(height)
                    End If
                    Dim shapeText As String = "矩形"
                    If PropertyDic.ContainsKey("CrossSectionShape") Then
                        shapeText = PropertyDic.Item("CrossSectionShape")
                    End If
                    If shapeText = "矩形" Then
                        lengthResult = String.Format("pi*{2}*{1}*{0}", height, width, result.Quantity)
                    Else
                        lengthResult = String.Format("{4}*2*(({0}/2+{1})*{2}+({0}/2+{3})*{2})", Math.Round(Math.PI, 3), diameter, result.Quantity, width, height)
                    End If
                    result = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.ComputePipeSteelMass, PropertyDic, IsIncorporeity)
                    result.Formula = lengthResult
                    allResult.Add(result)
            End Select
        Next

        Return allResult
    End Function
    ''' <summary>
    ''' 方管的其他配件列表类的附加计算参数
    ''' </summary>
    Friend Overrides Function OtherAccessoriesCalculationParameters(ByVal list As List(Of AccessoriesFamily), ByVal pList As List(Of CalculationParametersModel)) As Double
        ' add is assigned, not summed, so the result is the value from the last matching parameter
        ' across all fittings. It is 0 when nothing matches.
        Dim add As Double = 0
        For Each item In list
            '先判断限定条件相同的
            For Each paramItem In pList.Where(Function(x) x.RulesClassificationName = item.CtpType)
                ' A parameter with no attribute conditions applies to every fitting of that
                ' classification.
                If String.IsNullOrEmpty(paramItem.AttributeName) AndAlso String.IsNullOrEmpty(paramItem.RulesAttributeName) Then
                    add = ReservedValueCompare(Me, item, paramItem.ChangeValue)
                ElseIf String.IsNullOrEmpty(paramItem.AttributeName) Then    '分类类型
                    If String.IsNullOrEmpty(paramItem.RulesAttributeName) Then
                        add = ReservedValueCompare(Me, item, paramItem.ChangeValue)
                    ElseIf PropertyValueCompare(item, paramItem.RulesAttributeName, paramItem.RulesAttributeValue) Then
                        add = ReservedValueCompare(Me, item, paramItem.ChangeValue)
                    End If
                Else '属性类型
                    ' An attribute condition is checked on this element. An optional rules
                    ' attribute is then checked on the fitting.
                    If PropertyValueCompare(Me, paramItem.AttributeName, paramItem.AttributeValue) Then
                        If String.IsNullOrEmpty(paramItem.RulesAttributeName) Then
                            add = ReservedValueCompare(Me, item, paramItem.ChangeValue)
                        ElseIf PropertyValueCompare(item, paramItem.RulesAttributeName, paramItem.RulesAttributeValue) Then
                            add = ReservedValueCompare(Me, item, paramItem.ChangeValue)
                        End If
                    End If
                End If
            Next
        Next
        Return add
    End Function

    Friend Overrides Function GetCalcuRuelesAndCalcuParametersResultLength(ByVal item As CalcuRulesModel, ByVal pList As List(Of CalculationParametersModel)) As String
        ' The length is the adjusted line length followed by the extra-parameter term for the
        ' fittings in OtherAccessoriesList.
        Dim resultStr As String = RulesOperationLength(item, pList)
        resultStr = CumsumReturnsFormula(resultStr, OtherAccessoriesCalculationParametersToString(OtherAccessoriesList, pList))
        Return resultStr
    End Function

    Friend Overrides Function RulesOperationLength(ByVal item As CalcuRulesModel, ByVal paramList As List(Of CalculationParametersModel)) As String
        Dim str As String = String.Empty
        Dim result As String = String.Empty
        ' The base term is this element's own length, and every adjustment below is appended to
        ' it.
        str = ReturnsSingleFormula(CtpName, CurrLineLength(), True)
        Dim increase = item.ToIncreaseAndDecreaseStringList(item.ChangeValue)
        ' No adjustments, or an Original marker among them, means only the element's own length is
        ' counted.
        If increase Is Nothing OrElse increase.Count = 0 OrElse increase.Contains(IncreaseAndDecreaseEnum.Original) Then '判断是否有增减
            Return str
        End If
        If AccessoriesList.Count > 0 Then
            For Each accItem In AccessoriesList
                ' A fitting contributes only if its kind is listed in the rule's adjustments. Each
                ' term written refers to the fitting by CtpName.
                If increase.Contains(accItem.AccessType) Then
                    If accItem.AccessType = AccessoriesType.直管 Then
                        ' A straight-pipe fitting adds half of its term, written as CtpName/2.
                        str = CumsumReturnsFormula(str, String.Format("{0}/2", accItem.CtpName, ToMiUnit(accItem.Length / 2)))
                    ElseIf accItem.AccessType = AccessoriesType.管帽 Then
                        str = CumsumReturnsFormula(str, String.Format("{0}", accItem.CtpName, ToMiUnit(accItem.Length)))
                    ElseIf accItem.AccessType = AccessoriesType.阀门 Then  '阀门
                        ' A valve adds half of its term, plus its own extra-parameter term built
                        ' from a one-item list.
                        str = CumsumReturnsFormula(str, String.Format("{0}/2", accItem.CtpName, ToMiUnit(accItem.Length / 2)))
                        Dim plist = New List(Of AccessoriesFamily)
                        plist.Add(accItem)
                        str = CumsumReturnsFormula(str, OtherAccessoriesCalculationParametersToString(plist, paramList))
                    Else
                        ' PropertyDic.Item throws KeyNotFoundException if a parameter names an
                        ' attribute key this element lacks. Matching parameters must have the same
                        ' value as this element.
                        Dim cplist = paramList.Where(Function(y) Not String.IsNullOrEmpty(y.AttributeName) AndAlso y.AttributeValue = PropertyDic.Item(y.AttributeName))
                        For Each itemp In cplist
                            result = String.Empty
                            Dim tempValue As Integer = 0
                            ' Size text that is not an integer leaves 0, which matches only when
                            ' LongLength is also 0. For example, Size 500 with Height 500 and
                            ' Width 320 matches, since LongLength is 500.
                            Integer.TryParse(itemp.Size, tempValue)
                            If String.IsNullOrEmpty(itemp.Size) OrElse itemp.Size = "" OrElse tempValue = Me.LongLength Then
                                If accItem.AccessType = AccessoriesType.三通 OrElse accItem.AccessType = AccessoriesType.四通 Then
                                    result = String.Format("{0}", accItem.CtpName,
                                                         ToMiUnit(accItem.Length))
                                    str = CumsumReturnsFormula(str, result)
                                ElseIf accItem.AccessType = AccessoriesType.大小头 Then
                                    Dim ductCom As RaldaZa.Az3D.Base.DuctAccessoriesComputeMode
                                    ' The parameter's ChangeValue picks the reducer mode.
                                    ' Unparsable text leaves the enum's zero value.
                                    [Enum].TryParse(Of RaldaZa.Az3D.Base.DuctAccessoriesComputeMode)(itemp.ChangeValue, ductCom)
                                    Select Case ductCom
                                        Case RaldaZa.Az3D.Base.DuctAccessoriesComputeMode.Original,
                                         RaldaZa.Az3D.Base.DuctAccessoriesComputeMode.Default
                                            '过渡件默认计算从头到中间，(过渡件/接设备除外)
                                            result = String.Format("{0}/2", accItem.CtpName,
                                                         ToMiUnit(accItem.Length / 2))
                                            str = CumsumReturnsFormula(str, result)
                                        Case RaldaZa.Az3D.Base.DuctAccessoriesComputeMode.Coefficient45
                                            ' Coefficient45 counts the reducer in full only for
                                            ' the pipe chosen below. Otherwise result stays empty,
                                            ' because it was reset at the top of the parameter
                                            ' loop.
                                            If accItem.ConnectingElements.Count > 1 Then '只有三个三通、或者四通有长连接，以连接的管道较大的向下连接
                                                Dim pointElem = accItem.ConnectingElements.FirstOrDefault(Function(x) x.IsLocationPoint)
                                                If pointElem Is Nothing Then
                                                    Dim fApp As FGLineFamily = New FGLineFamily(accItem.ConnectingElements(0), PropModel)
                                                    Dim sApp As FGLineFamily = New FGLineFamily(accItem.ConnectingElements(1), PropModel)
                                                    ' With no point-located neighbour, the first two
                                                    ' connections are compared by ShapePerimeter. Only
                                                    ' the pipe with the larger perimeter gets the full
                                                    ' term, and a tie goes to the second.
                                                    If fApp.ShapePerimeter > sApp.ShapePerimeter Then
                                                        If fApp.CurrElement.Id.IntegerValue = CurrElement.Id.IntegerValue Then
                                                            result = String.Format("{0}", accItem.CtpName,
                            ToMiUnit(accItem.Length))
                                                        End If
                                                    Else
                                                        If sApp.CurrElement.Id.IntegerValue = CurrElement.Id.IntegerValue Then
                                                            result = String.Format("{0}", accItem.CtpName,
                       ToMiUnit(accItem.Length))
                                                        End If
                                                    End If
                                                Else
                                                    ' With a point-located neighbour, the full term goes
                                                    ' to this pipe only if that neighbour is in its own
                                                    ' AccessoriesList.
                                                    If AccessoriesList.Any(Function(x) x.CurrElement.Id.IntegerValue = pointElem.Id.IntegerValue) Then
                                                        result = String.Format("{0}", accItem.CtpName,
                            ToMiUnit(accItem.Length))
                                                    End If
                                                End If
                                            End If

                                            str = CumsumReturnsFormula(str, result)
                                    End Select
                                ElseIf accItem.AccessType = AccessoriesType.弯头 Then '只有弯头可以使用这个计算弯头中心
                                    Dim ductCom As RaldaZa.Az3D.Base.DuctAccessoriesComputeMode
                                    [Enum].TryParse(Of RaldaZa.Az3D.Base.DuctAccessoriesComputeMode)(itemp.ChangeValue, ductCom)
                                    Dim lengthResult As Double = accItem.Length / 2
                                    ' For a Z-shaped elbow between two point-located neighbours,
                                    ' either of which is an elbow, the length is set to full
                                    ' instead of half.
                                    If accItem.SubAccessoriesType = SubAccessoriesType.乙字弯头 AndAlso accItem.ConnectingElements.Where(Function(x) x.IsLocationPoint).Count = 2 Then
                                        Dim ap1 = New AccessoriesFamily(accItem.ConnectingElements(0), PropModel)
                                        Dim ap2 = New AccessoriesFamily(accItem.ConnectingElements(1), PropModel)
                                        If ap1.AccessType = AccessoriesType.弯头 OrElse ap2.AccessType = AccessoriesType.弯头 Then
                                            lengthResult = accItem.Length
                                        End If
                                    End If
                                    Select Case ductCom
                                        Case RaldaZa.Az3D.Base.DuctAccessoriesComputeMode.Original '默认计算1/2
                                            ' In Original mode a fitting with a nonzero
                                            ' RadianLength takes the second branch. Both branches
                                            ' write the term as CtpName/2.
                                            If accItem.RadianLength = 0 Then
                                                '过渡件默认计算从头到中间，(过渡件/接设备除外)
                                                result = String.Format("{0}/2", accItem.CtpName, ToMiUnit(lengthResult))
                                                str = CumsumReturnsFormula(str, result)
                                            Else
                                                result = String.Format("{0}/2", accItem.CtpName, ToMiUnit(accItem.RadianLength / 2))
                                                str = CumsumReturnsFormula(str, result)
                                            End If
                                        Case RaldaZa.Az3D.Base.DuctAccessoriesComputeMode.TotalLength '计算过渡中心到终点,
                                            result = String.Format("{0}/2", accItem.CtpName, ToMiUnit(lengthResult))
                                            str = CumsumReturnsFormula(str, result)
                                    End Select
                                End If
                                ' Once a size-matched parameter has been handled, the per-kind
                                ' rules below are skipped for it.
                                Continue For
                            End If

                            '' 增加代码 根据不同管件 不同连接方式 ，选择弯头随管道变化规则 2018-06-04
                            Select Case accItem.AccessType
                                Case AccessoriesType.大小头
                                    '非变径连接 直接取长度1/2, 此处判断大小头构件是否有两段共线的管道连接，2个则取1/2，1个则取全长，没有则取 不计算 20200729
                                    '判断逻辑 连接构件是管道，且连接类型为共线连接 或者不是共线连接但是是相交连接
                                    Dim 连接管道数 As Integer = accItem.ConnectingElements.Where(Function(x) x.IsLocationCurve).Count
                                    If 连接管道数 = 2 Then
                                        str = CumsumReturnsFormula(str, String.Format("{0}/2", accItem.CtpName, ToMiUnit(accItem.Length / 2)))
                                    ElseIf 连接管道数 = 1 Then
                                        Dim point = accItem.ConnectingElements.Where(Function(x) x.IsLocationPoint).FirstOrDefault
                                        If point Is Nothing Then
                                            str = CumsumReturnsFormula(str, String.Format("{0}", accItem.CtpName, ToMiUnit(accItem.Length)))
                                        Else
                                            '1-2----1-20200409 对于不共线的情况不计算， 5-0 20200624 大小头计算长度的时候，不能在相连分歧管上面进行长度分配，只能分配到相连的主管上 相连管道为三通 四通的取全长，其他（弯头）管道取1/2
                                            Dim conne As New AccessoriesFamily(point, Me.PropModel)
                                            Dim allType() As AccessoriesType = New AccessoriesType() {AccessoriesType.三通, AccessoriesType.四通, AccessoriesType.弯头}
                                            ' A tee, cross or elbow on the far side means the
                                            ' reducer is counted in full on this pipe. Any other
                                            ' neighbour gives half.
                                            If conne IsNot Nothing AndAlso allType.Contains(conne.AccessType) Then
                                                str = CumsumReturnsFormula(str, String.Format("{0}", accItem.CtpName, ToMiUnit(accItem.Length)))
                                            Else
                                                str = CumsumReturnsFormula(str, String.Format("{0}/2", accItem.CtpName, ToMiUnit(accItem.Length / 2)))
                                            End If
                                        End If
                                    End If
                                Case AccessoriesType.弯头
                                    ' Elbows on the size-mismatch path always add half.
                                    str = CumsumReturnsFormula(str, String.Format("{0}/2", accItem.CtpName, ToMiUnit(accItem.Length / 2)))
                                Case Else
                                    ' Any other listed kind adds its full term.
                                    str = CumsumReturnsFormula(str, String.Format("{0}", accItem.CtpName, ToMiUnit(accItem.Length)))
                            End Select
                        Next
                    End If
                End If
            Next
            ' Both return points give the same string. With an empty AccessoriesList only the base
            ' length term is returned.
            Return str
        End If

        Return str

    End Function

End Class
