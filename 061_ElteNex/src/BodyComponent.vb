' Produces surface-area and volume entries for a Revit element through the LineBaseFamily base.
' Each override walks a list of calculation rules and, for rule items 10 and 11, adds at most one
' SingleRealityModel per item, each carrying a formula string built by ReturnsSingleFormula. The
' incorporeity override first narrows the rules to the current specialty and component type and
' takes its value from CurrLineLength(). RulesParameter1 keeps every rule and measures the
' element's geometry through CustomComponentCalculation.
Imports Autodesk.Revit.DB
Imports AZPropertyOperation
Imports RaldaZa.Az3D.Base

Class BodyComponent
    Inherits LineBaseFamily
    Sub New(ByVal elem As Element, ByVal prop As BaseProperty)
        MyBase.New(elem, prop)
    End Sub

    Sub New(ByVal elem As Element, ByVal prop As BaseProperty, ByVal propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
    End Sub

    ''' <summary>
    ''' Builds the component from an element id string and a result value instead of a live Element;
    ''' like the other two constructors, it only forwards its arguments to LineBaseFamily.
    ''' </summary>
    Friend Sub New(ByVal elemId As String, ByVal prop As BaseProperty, ByVal propertyDic As Dictionary(Of String, String),
                   ByVal resultValue As Double)
        MyBase.New(elemId, prop, propertyDic, resultValue)
    End Sub

    Friend Overrides Function RulesParameterIncorporeity(ByVal rList As List(Of CalcuRulesModel),
                                                         ByVal pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        ' Only rules whose specialty name equals ProfessionalTypes and whose CptName equals
        ' CtpType are processed, so rules for other specialties or component types yield no
        ' entries here.
        Dim _rList = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim _pList = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim formulaStr As String = String.Empty
        Dim sRModel As SingleRealityModel
        Dim sRlist = New List(Of SingleRealityModel)
        For Each rModel In _rList
            Select Case rModel.CalcuItem
                Case 10
                    ' The Any check skips item 10 when sRlist already holds an entry whose
                    ' ComputeItemName is 10, so a rule listed twice still yields one entry; rule
                    ' order decides entry order.
                    If Not sRlist.Any(Function(x) x.ComputeItemName = 10) Then
                        ' In this path the area and volume formulas are both built from
                        ' CurrLineLength(), not from measured geometry.
                        formulaStr = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        sRModel = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode,
                                                         CalcuItemEnum.表面积, PropertyDic, IsIncorporeity, 0L)
                        sRModel.Formula = formulaStr
                        sRlist.Add(sRModel)
                    End If
                Case 11 '体积,
                    If Not sRlist.Any(Function(x) x.ComputeItemName = 11) Then
                        formulaStr = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        sRModel = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode,
                                                         CalcuItemEnum.体积, PropertyDic, IsIncorporeity, 0L)
                        sRModel.Formula = formulaStr
                        sRlist.Add(sRModel)
                    End If
            End Select
        Next
        ' An empty list is returned when no matching rule asks for item 10 or 11.
        Return sRlist
    End Function

    Friend Overrides Function RulesParameter1(ByVal rList As List(Of CalcuRulesModel),
                                              ByVal pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        ' Unlike the incorporeity override, no filtering by specialty or component type is applied
        ' here, so every rule in rList is considered.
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
                Case 10
                    If Not sRlist.Any(Function(x) x.ComputeItemName = 10) Then
                        ' Surface area is measured from CurrElement by CustomComponentCalculation
                        ' and rounded by ToDecimalPlace before it is turned into formula text.
                        formulaStr = ReturnsSingleFormula(CtpName, ToDecimalPlace(cpc.GetSurfaceArea(CurrElement)), False)
                        sRModel = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode,
                                                     CalcuItemEnum.表面积, PropertyDic, IsIncorporeity, 0L)
                        sRModel.Formula = formulaStr
                        sRlist.Add(sRModel)
                    End If
                Case 11
                    If Not sRlist.Any(Function(x) x.ComputeItemName = 11) Then
                        ' Volume goes through the same measure, round and format steps as the area
                        ' case.
                        formulaStr = ReturnsSingleFormula(CtpName, ToDecimalPlace(cpc.GetVolume(CurrElement)), False)
                        sRModel = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode,
                                                        CalcuItemEnum.体积, PropertyDic, IsIncorporeity, 0L)
                        sRModel.Formula = formulaStr
                        sRlist.Add(sRModel)
                    End If
            End Select
        Next
        Return sRlist
    End Function

End Class
