' Produces quantity results for a flange-type element, limited to the single components-count
' item, on top of LineBaseFamily. The constructors only forward to the base class, which supplies
' the shared state read here, such as CurrElementId, FloorNumber, PropertyDic, IsIncorporeity and
' ComputedResult. RulesParameterIncorporeity and RulesParameter1 turn rule lists into results,
' while DefaultCalcuRulesFormula1 builds one result without any rules.
Imports Autodesk.Revit.DB
Imports AZPropertyOperation
Imports RaldaZa.Az3D.Base

Class FlangeComponent
    Inherits LineBaseFamily

    Sub New(ByVal elem As Autodesk.Revit.DB.Element, ByVal prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
    End Sub

    Sub New(ByVal elem As Autodesk.Revit.DB.Element, ByVal prop As AZPropertyOperation.BaseProperty, ByVal propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
    End Sub

    ''' <summary>
    ''' Builds from an element id string and an already computed resultValue instead of a Revit
    ''' Element.
    ''' </summary>
    Friend Sub New(ByVal elemId As String, ByVal prop As BaseProperty, ByVal propertyDic As Dictionary(Of String, String), ByVal resultValue As Double)
        MyBase.New(elemId, prop, propertyDic, resultValue)
    End Sub

    Friend Overrides Function RulesParameterIncorporeity(ByVal rList As List(Of CalcuRulesModel), ByVal pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        ' Keeps only rules whose specialty name equals ProfessionalTypes and whose CptName equals
        ' CtpType, so when nothing matches the method returns an empty list.
        Dim tempR As List(Of CalcuRulesModel) = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim tempP As List(Of CalculationParametersModel) = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim parameterFamily As String = String.Empty
        Dim resultList As New List(Of SingleRealityModel)()

        For Each rule In tempR
            Select Case rule.CalcuItem
                Case CalcuItemEnum.ComponentsNumber
                    ' The Any check keeps at most one ComponentsNumber entry even when several
                    ' matching rules name that item; rules for other items fall through the Select
                    ' and add nothing.
                    If resultList.Any(Function(x) x.ComputeItemName = CalcuItemEnum.ComponentsNumber) = False Then
                        Dim data1 = New SingleRealityModel(CInt(CurrElementId), FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.ComponentsNumber, PropertyDic, IsIncorporeity, 0L)
                        ' The formula comes from CtpName and the element's ComputedResult.
                        data1.Formula = ReturnsSingleFormula(CtpName, ComputedResult, False)
                        resultList.Add(data1)
                    End If
            End Select
        Next

        Return resultList
    End Function

    ''' <summary>
    ''' 返回计算规则方程
    ''' </summary>
    Friend Overrides Function RulesParameter1(ByVal rList As List(Of CalcuRulesModel), ByVal pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        ' Unlike RulesParameterIncorporeity, the rules are not filtered, so a ComponentsNumber
        ' rule of any specialty or component type produces the entry.
        Dim tempR As List(Of CalcuRulesModel) = rList
        Dim tempP As List(Of CalculationParametersModel) = pList
        Dim parameterFamily As String = String.Empty
        Dim selectParameter As CalculationParametersModel = Nothing
        Dim _CalculationResult = CType(0, Double)
        Dim resultList As New List(Of SingleRealityModel)() '最终结果

        Dim CustomComponent As New CustomComponentCalculation
        For Each rule In tempR
            Select Case rule.CalcuItem
                Case CalcuItemEnum.ComponentsNumber
                    If resultList.Any(Function(x) x.ComputeItemName = CalcuItemEnum.ComponentsNumber) = False Then
                        Dim data1 = New SingleRealityModel(CInt(CurrElementId), FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.ComponentsNumber, PropertyDic, IsIncorporeity, 0L)
                        ' The formula uses the fixed value 0.5 here, whatever the element's
                        ' ComputedResult is.
                        data1.Formula = ReturnsSingleFormula(CtpName, 0.5, False)
                        resultList.Add(data1)
                    End If
            End Select
        Next
        Return resultList
    End Function


    Friend Overrides Function DefaultCalcuRulesFormula1() As List(Of SingleRealityModel)
        Dim resultList As New List(Of SingleRealityModel)()
        ' The result always holds exactly one ComponentsNumber entry.
        Dim data1 = New SingleRealityModel(CInt(CurrElementId), FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.ComponentsNumber, PropertyDic, IsIncorporeity, 0L)
        ' For example, a ComputedResult of 3 gives the formula text "3"; otherwise the generic
        ' ComponentsNumber formula from CalculationOperator is used.
        If IsIncorporeity = True Then
            data1.Formula = ComputedResult.ToString()
        Else
            data1.Formula = CalculationOperator.GetCalcuItemFormula(eCalcuItemEnumMathFormula.ComponentsNumber)
        End If
        resultList.Add(data1)
        Return resultList
    End Function

End Class
