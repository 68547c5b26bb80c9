' Turns a structural component's calculation rules into result rows, one SingleRealityModel per
' calculation item. Each row carries a formula built by ReturnsSingleFormula from the component
' name and a quantity. RulesParameterIncorporeity keeps only rules that match the current
' profession and component type, and it measures by line length. RulesParameter1 takes every rule
' it is given and measures by areas from CustomComponentCalculation on the current element. Both
' methods walk the rules in order, act only on the four items Name6 to Name9, and emit at most one
' row per item, so repeated rules are ignored.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RaldaZa.Az3D.Base
Imports RaldaZa.AzCommonLib.PublicFunctions

''' <summary>
''' The constructors pass straight to LineBaseFamily; the string-id overload also forwards a
''' precomputed result value.
''' </summary>
Class StructuralComponent
    Inherits LineBaseFamily

    Public Sub New(elem As Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
    End Sub
    Public Sub New(elem As Element, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
    End Sub
    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String), resultValue As Double)
        MyBase.New(elemId, prop, propertyDic, resultValue)
    End Sub


    ''' <summary>
    ''' Quantities here come from the element's line length, except item Name6, which is a plain
    ''' count of 1.
    ''' </summary>
    Friend Overrides Function RulesParameterIncorporeity(rList As List(Of CalcuRulesModel), pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        ' A rule is kept only when both its profession name and its component name match this
        ' element; if nothing matches, the method returns an empty list.
        Dim tempRList = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim tempPList = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim formulaStr = String.Empty
        Dim tempSr As SingleRealityModel
        Dim tempList As New List(Of SingleRealityModel)

        ' The first occurrence of each item wins. Because of the Any check before each add, a rule
        ' list with two Name7 entries still produces a single Name7 row, and the output order
        ' follows the first appearance of each item.
        For Each relem In tempRList
            Select Case relem.CalcuItem
                Case CalcuItemEnum.CustomizeByProfession_Name6
                    If Not tempList.Any(Function(m) m.ComputeItemName = CalcuItemEnum.CustomizeByProfession_Name6) Then
                        tempSr = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.CustomizeByProfession_Name6, PropertyDic, IsIncorporeity)
                        tempSr.Formula = ReturnsSingleFormula(CtpName, 1, False)
                        tempList.Add(tempSr)
                    End If
                Case CalcuItemEnum.CustomizeByProfession_Name7
                    If Not tempList.Any(Function(m) m.ComputeItemName = CalcuItemEnum.CustomizeByProfession_Name7) Then
                        ' CurrLineLength is called separately for each of Name7, Name8 and Name9
                        ' when that item is reached.
                        formulaStr = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        tempSr = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.CustomizeByProfession_Name7, PropertyDic, IsIncorporeity)
                        tempSr.Formula = formulaStr
                        tempList.Add(tempSr)
                    End If
                Case CalcuItemEnum.CustomizeByProfession_Name8
                    If Not tempList.Any(Function(m) m.ComputeItemName = CalcuItemEnum.CustomizeByProfession_Name8) Then
                        formulaStr = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        tempSr = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.CustomizeByProfession_Name8, PropertyDic, IsIncorporeity)
                        tempSr.Formula = formulaStr
                        tempList.Add(tempSr)
                    End If
                Case CalcuItemEnum.CustomizeByProfession_Name9
                    If Not tempList.Any(Function(m) m.ComputeItemName = CalcuItemEnum.CustomizeByProfession_Name9) Then
                        formulaStr = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        tempSr = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.CustomizeByProfession_Name9, PropertyDic, IsIncorporeity)
                        tempSr.Formula = formulaStr
                        tempList.Add(tempSr)
                    End If
            End Select
        Next

        Return tempList
    End Function

    ''' <summary>
    ''' Unlike the incorporeal variant, this method uses the rule list unfiltered, so any rule whose
    ''' item is Name6 to Name9 produces a row, whatever its profession or component name.
    ''' </summary>
    Friend Overrides Function RulesParameter1(rList As List(Of CalcuRulesModel), pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        Dim tempRList = rList
        Dim tempPList = pList
        Dim formulaStr = String.Empty
        Dim tempP As CalculationParametersModel = Nothing '计算参数
        Dim tempV As Double = 0
        Dim tempSr As SingleRealityModel
        Dim tempList As New List(Of SingleRealityModel)
        Dim computeComponentsVal As New CustomComponentCalculation
        ' GetBottomArea is evaluated once before the loop, even when no rule asks for an area. Its
        ' return value feeds Name7, while the variable passed into it feeds Name9, and that
        ' variable stays 0 unless the call writes back to it.
        Dim leanAreaBottomArea As Double = 0
        Dim leanAreaBottomArea1 = computeComponentsVal.GetBottomArea(CurrElement, leanAreaBottomArea)

        For Each relem In tempRList
            Select Case relem.CalcuItem
                Case CalcuItemEnum.CustomizeByProfession_Name6
                    If Not tempList.Any(Function(m) m.ComputeItemName = CalcuItemEnum.CustomizeByProfession_Name6) Then
                        tempSr = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.CustomizeByProfession_Name6, PropertyDic, IsIncorporeity)
                        ' Name6 is a unit count: its quantity is fixed at 1 regardless of
                        ' geometry.
                        tempSr.Formula = ReturnsSingleFormula(CtpName, 1, False)
                        tempList.Add(tempSr)
                    End If
                Case CalcuItemEnum.CustomizeByProfession_Name7
                    If Not tempList.Any(Function(m) m.ComputeItemName = CalcuItemEnum.CustomizeByProfession_Name7) Then
                        formulaStr = ReturnsSingleFormula(CtpName, ToDecimalPlace(leanAreaBottomArea1), False)

                        tempSr = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.CustomizeByProfession_Name7, PropertyDic, IsIncorporeity)
                        tempSr.Formula = formulaStr
                        tempList.Add(tempSr)
                    End If
                Case CalcuItemEnum.CustomizeByProfession_Name8
                    If Not tempList.Any(Function(m) m.ComputeItemName = CalcuItemEnum.CustomizeByProfession_Name8) Then
                        ' Name8 uses the element's projective facade area, which is fetched only
                        ' when that item is reached.
                        formulaStr = ReturnsSingleFormula(CtpName, ToDecimalPlace(computeComponentsVal.GetProjectiveFacedeArea(CurrElement)), False)
                        tempSr = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.CustomizeByProfession_Name8, PropertyDic, IsIncorporeity)
                        tempSr.Formula = formulaStr
                        tempList.Add(tempSr)
                    End If
                Case CalcuItemEnum.CustomizeByProfession_Name9
                    If Not tempList.Any(Function(m) m.ComputeItemName = CalcuItemEnum.CustomizeByProfession_Name9) Then
                        formulaStr = ReturnsSingleFormula(CtpName, ToDecimalPlace(leanAreaBottomArea), False)

                        tempSr = New SingleRealityModel(CurrElementId, FloorNumber, SystemId, PropertyHashCode, CalcuItemEnum.CustomizeByProfession_Name9, PropertyDic, IsIncorporeity)
                        tempSr.Formula = formulaStr
                        tempList.Add(tempSr)
                    End If
            End Select
        Next

        ' Rules for items other than Name6 to Name9 fall through the Select without effect, so the
        ' returned list can be empty.
        Return tempList
    End Function
End Class
