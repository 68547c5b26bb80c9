' Produces count entries for a Revit element through the LineBaseFamily base. Each override walks
' the calculation rules and, for rule items 6 (数量) and 12 (次扣数量), adds at most one
' SingleRealityModel per item with a formula string. The incorporeity override first limits rules
' to the current specialty and component type and writes ComputedResult as the count.
' RulesParameter1 keeps every rule and writes a fixed count of 1. Both overrides build the item-12
' formula the same way, from an optional element property multiplied by zero.
Imports Autodesk.Revit.DB
Imports AZPropertyOperation
Imports RaldaZa.Az3D.Base

Class PointComponent
    Inherits LineBaseFamily
    Sub New(ByVal elem As Element, ByVal prop As BaseProperty)
        MyBase.New(elem, prop)
    End Sub

    Sub New(ByVal elem As Element, ByVal prop As BaseProperty, ByVal propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
    End Sub

    ''' <summary>
    ''' Builds the component from an element id string and a result value instead of a live Element;
    ''' every constructor only forwards to LineBaseFamily.
    ''' </summary>
    Friend Sub New(ByVal elemId As String, ByVal prop As BaseProperty, ByVal propertyDic As Dictionary(Of String, String),
                   ByVal resultValue As Double)
        MyBase.New(elemId, prop, propertyDic, resultValue)
    End Sub

    Friend Overrides Function RulesParameterIncorporeity(ByVal rList As List(Of CalcuRulesModel),
                                                         ByVal pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        ' Only rules matching the current specialty name (ProfessionalTypes) and component type
        ' (CtpType) are processed; any other rule produces nothing.
        Dim _rList = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim _pList = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim formulaStr As String = String.Empty
        Dim sRModel As SingleRealityModel
        Dim sRlist = New List(Of SingleRealityModel)
        For Each rModel In _rList
            Select Case rModel.CalcuItem
                Case 6
                    ' The Any check skips item 6 when sRlist already has an entry whose
                    ' ComputeItemName is 6, so a duplicated rule still yields one entry.
                    If Not sRlist.Any(Function(x) x.ComputeItemName = 6) Then
                        sRModel = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode,
                                                          CalcuItemEnum.数量, PropertyDic, IsIncorporeity, 0L)
                        ' The count here comes from ComputedResult held by the base class, not the
                        ' fixed 1 used in RulesParameter1.
                        sRModel.Formula = ReturnsSingleFormula(CtpName, ComputedResult, False)
                        sRlist.Add(sRModel)
                    End If
                Case 12
                    If Not sRlist.Any(Function(x) x.ComputeItemName = 12) Then
                        Dim sub_quantity As Double = 0
                        ' When the property key is absent, sub_quantity stays 0 and the formula
                        ' becomes "0*0".
                        If PropertyDic.ContainsKey(ConstModel.QuantityIncorporeity) Then
                            sub_quantity = GetPropertyToDouble(ConstModel.QuantityIncorporeity)
                        End If
                        ' The property value is written into the formula but multiplied by zero,
                        ' so the expression evaluates to 0 whatever the value; a property of 3
                        ' gives "3*0".
                        formulaStr = String.Format("{0}*0", sub_quantity)
                        sRModel = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode,
                                                         CalcuItemEnum.次扣数量, PropertyDic, IsIncorporeity, 0L)
                        sRModel.Formula = formulaStr
                        sRlist.Add(sRModel)
                    End If
            End Select
        Next
        Return sRlist
    End Function

    Friend Overrides Function RulesParameter1(ByVal rList As List(Of CalcuRulesModel),
                                              ByVal pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        ' No specialty or component-type filter is applied in this override; every rule in rList
        ' is considered.
        Dim _rList = rList
        Dim _pList = pList
        Dim formulaStr As String = String.Empty
        Dim currPModel As CalculationParametersModel = Nothing
        Dim currValue As Double = 0
        Dim sRModel As SingleRealityModel
        Dim sRlist = New List(Of SingleRealityModel)
        Dim cpc As New CustomComponentCalculation
        For Each rModel In _rList
            Select Case rModel.CalcuItem
                Case 6
                    If Not sRlist.Any(Function(x) x.ComputeItemName = 6) Then
                        sRModel = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode,
                                             CalcuItemEnum.数量, PropertyDic, IsIncorporeity, 0L)
                        ' Each element counts as exactly one in this path, whatever ComputedResult
                        ' holds.
                        sRModel.Formula = ReturnsSingleFormula(CtpName, 1.0R, False)
                        sRlist.Add(sRModel)
                    End If
                Case 12
                    If Not sRlist.Any(Function(x) x.ComputeItemName = 12) Then
                        Dim sub_quantity As Double = 0
                        ' Same optional lookup and zero-multiplied formula as the incorporeity
                        ' override, so item 12 produces identical text in both paths.
                        If PropertyDic.ContainsKey(ConstModel.QuantityIncorporeity) Then
                            sub_quantity = GetPropertyToDouble(ConstModel.QuantityIncorporeity)
                        End If
                        formulaStr = String.Format("{0}*0", sub_quantity)
                        sRModel = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode,
                                                         CalcuItemEnum.次扣数量, PropertyDic, IsIncorporeity, 0L)
                        sRModel.Formula = formulaStr
                        sRlist.Add(sRModel)
                    End If
            End Select
        Next
        ' An empty list is returned when no rule asks for item 6 or 12.
        Return sRlist
    End Function
End Class
