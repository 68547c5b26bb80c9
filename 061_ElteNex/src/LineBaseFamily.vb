' Works out the quantity of a straight pipe run for a takeoff and produces formula records for it.
' LineLength reads the element's own length and can walk its connected fittings, adding the length
' of each fitting whose type is in AccessTypeList. The walk goes deeper through chained fittings
' while the allowed type list gets shorter. The walk also fills AccessoriesList and
' OtherAccessoriesList, which the rule methods read later. LineLength or ExecCompute should
' therefore run before RulesParameter, RulesParameter1 or AllCalculatedQuantity*, or fitting terms
' and adjustments are left out. The rule methods turn CalcuRulesModel items into formula strings
' keyed by item code, and DataTable.Compute turns those strings into numbers where needed.
Imports System.Text.RegularExpressions

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports RaldaZa.Az3D.Base.Model
Imports ExtendProperty

Friend Class LineBaseFamily
    Inherits BasicsFamily

    ''' <summary>
    ''' The last result of LineLength, or the length given to the id-based constructor.
    ''' ComputedResult returns it, and it stays 0 until one of those sets it.
    ''' </summary>
    Private _computedResult As Double = 0
    ''' <summary>
    ''' The cached raw length of the element. CurrLineLength refreshes it from the element whenever
    ''' one is present; otherwise it keeps whatever value the constructor gave it.
    ''' </summary>
    Private _length As Double = 0
    ''' <summary>
    ''' Fitting types that LineLength may add to the segment length. Both Element constructors seed
    ''' three entries, and InitAccessTypeConne can append more. The id-based constructor does not
    ''' create the list.
    ''' </summary>
    Private AccessTypeList As List(Of AccessoriesType)
    ''' <summary>
    ''' Holds the bitwise Or of every entry in AccessTypeList. It is built by InitAccessTypeConne
    ''' and is rebuilt in full on each call.
    ''' </summary>
    Private AccessTypeConneValues As AccessoriesType

    ''' <summary>
    ''' Seeds the default chainable types, so LineLength can match 三通, 四通 and 弯头 fittings even if
    ''' InitAccessTypeConne is never called.
    ''' </summary>
    Public Sub New(elem As Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
        AccessTypeList = New List(Of AccessoriesType)
        AccessTypeList.Add(AccessoriesType.三通)
        AccessTypeList.Add(AccessoriesType.四通)
        AccessTypeList.Add(AccessoriesType.弯头)
    End Sub

    ''' <summary>
    ''' Same as the constructor above, but passes a property dictionary to the base class.
    ''' AccessTypeList gets the same three default entries.
    ''' </summary>
    Public Sub New(elem As Element, prop As AZPropertyOperation.BaseProperty,
                   propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
        AccessTypeList = New List(Of AccessoriesType)
        AccessTypeList.Add(AccessoriesType.三通)
        AccessTypeList.Add(AccessoriesType.四通)
        AccessTypeList.Add(AccessoriesType.弯头)
    End Sub


    ''' <summary>
    ''' Takes no Revit element. The length and the result are both set from currLength, so
    ''' ComputedResult and Length return that value right away. AccessTypeList stays unset here, so
    ''' InitAccessTypeConne, which indexes AccessTypeList(0), needs an instance made by one of the
    ''' Element constructors.
    ''' </summary>
    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String,
        String), currLength As Double)
        MyBase.New(elemId, prop, propertyDic)
        _length = currLength
        _computedResult = currLength
    End Sub

    ''' <summary>
    '''     指定连接的配件类型
    ''' </summary>
    Friend Sub InitAccessTypeConne(Optional acceTypeList As List(Of AccessoriesType) = Nothing)
        ' Appends the caller's types and skips any already present, so duplicates never enter the
        ' list. Passing Nothing leaves the list unchanged and only recomputes the Or below.
        If AccessTypeList IsNot Nothing AndAlso acceTypeList IsNot Nothing Then
            For Each ty As AccessoriesType In acceTypeList
                If Not AccessTypeList.Contains(ty) Then
                    AccessTypeList.Add(ty)
                End If
            Next
        End If

        ' Folds the list into one flag value. With the defaults, the result is 三通 Or 四通 Or 弯头. If
        ' a caller adds 三通 again, the list and the Or stay the same because the duplicate was
        ' skipped above.
        AccessTypeConneValues = AccessTypeList(0)
        For i As Integer = 1 To AccessTypeList.Count - 1
            AccessTypeConneValues = AccessTypeConneValues Or AccessTypeList(i)
        Next
    End Sub

    ''' <summary>
    '''     计算管段的长度
    ''' </summary>
    ''' <param name="isExtension">在计算管段长度时是否计算配件的延长长度？</param>
    Friend Overrides Sub ExecCompute(Optional isExtension As Boolean = True, Optional isToMi As Boolean = True)
        ' Delegates to LineLength. The returned value is dropped here, but LineLength also stores
        ' it in _computedResult, so ComputedResult reflects this call.
        LineLength(isExtension, isToMi)
    End Sub

    ''' <summary>
    '''     计算管段的长度
    ''' </summary>
    ''' <param name="isExtension">在计算管段长度时是否计算连接的配件？</param>
    Friend Overridable Function LineLength(Optional isExtension As Boolean = True,
                                           Optional isToMi As Boolean = True) As Double
        ' Raw length in element units. With no element the method returns this value straight
        ' away, without the isToMi conversion and without touching either accessory list.
        Dim lineLen As Double = CurrLineLength()
        If CurrElement Is Nothing Then Return lineLen

        ' A second instance over the same element gathers the fittings found during the walk. This
        ' instance's AccessoriesList is only replaced once the walk is done.
        Dim baseObj As BasicsFamily = New LineBaseFamily(CurrElement, PropModel, PropertyDic)
        Dim acceFamilyModel As AccessoriesFamily = Nothing
        Dim filAcceTypeList As List(Of AccessoriesType)

        ' Passes the segment's own name and raw length before any fitting terms, so the segment
        ' term comes ahead of the terms added in the loop below.
        CumsumReturnsFormula(baseObj.CtpName, lineLen)

        If isExtension Then
            Dim acceLen As Double = 0

            ' Only direct neighbours of the segment are visited here. Fittings further away are
            ' reached through the recursion in ConnectingAccessType.
            For Each eles As Element In MyBase.ConnectingElements
                acceFamilyModel = New AccessoriesFamily(eles, PropModel)

                ' Gives the list entries that strictly contain this fitting's type bits. The
                ' recursion below passes it on, so deeper fittings have to match a combined type
                ' rather than a single one.
                filAcceTypeList = FiltrateExcludeAccessType(acceFamilyModel.AccessType, AccessTypeList)
                ' Needs an exact entry in AccessTypeList; a shared bit is not enough. For example,
                ' with the defaults a 弯头 fitting is counted: its own length plus any chained
                ' lengths is added to lineLen, and its formula is appended.
                If IsExistAccessType(acceFamilyModel.AccessType, AccessTypeList) Then
                    baseObj.AccessoriesList.Add(acceFamilyModel)
                    acceLen = ConnectingAccessType(baseObj, acceFamilyModel, filAcceTypeList)
                    CumsumReturnsFormula(acceFamilyModel.JSReturnsFormula)
                    lineLen += acceLen
                ElseIf acceFamilyModel.AccessType = 0 OrElse _
                    acceFamilyModel.AccessType = AccessoriesType.设备 Then
                    OtherAccessoriesList.Add(acceFamilyModel)
                End If
            Next

            ' Clearing first means a second call to LineLength replaces the fittings from an
            ' earlier walk instead of adding to them.
            AccessoriesList.Clear()
            AccessoriesList.AddRange(baseObj.AccessoriesList)
        End If

        If Not isToMi Then 'do nothing
        Else
            ' Converts once, after every length has been summed in element units. With isToMi
            ' False the raw sum is stored and returned instead.
            lineLen = ToMiUnit(lineLen)
        End If

        ' Caches the result for the ComputedResult property.
        _computedResult = lineLen
        Return lineLen
    End Function

    ''' <summary>
    '''     指定类型的配件相连接
    ''' </summary>
    ''' <param name="pipeElem">ElementObj 的管段</param>
    ''' <param name="acceFamilyModel">ElementObj 的一个与管段连接的配件</param>
    ''' <param name="typeList">指定连接的配件类型</param>
    ''' <returns></returns>
    Friend Overridable Function ConnectingAccessType(pipeElem As BasicsFamily, acceFamilyModel As AccessoriesFamily,
                                                     typeList As List(Of
                                                         AccessoriesType)) As Double
        Dim lenAndLevel As Double = 0
        Dim filAcceTypeList As List(Of AccessoriesType)

        ' ownLen keeps the partial length on its own so that the 大小头/过渡件 case below can swap
        ' exactly this part for the full length.
        lenAndLevel = acceFamilyModel.CalceAccessoriesLength(pipeElem)
        Dim ownLen As Double = lenAndLevel

        ' Records the fitting's own term on the fitting, under its own name, before any terms from
        ' chained neighbours are appended.
        acceFamilyModel.CumsumReturnsFormula(acceFamilyModel.CtpName, lenAndLevel)

        ' Only fittings that IsCanConnectOther accepts look further. For the others, the result is
        ' their own length alone.
        If acceFamilyModel.IsCanConnectOther(acceFamilyModel.AccessType) Then
            Dim acceFamilyModel_t As AccessoriesFamily
            Dim l As Double = 0
            For Each eles As Element In acceFamilyModel.ConnectingElements '管路件连接的元素
                acceFamilyModel_t = New AccessoriesFamily(eles, PropModel)
                ' Neighbours of type 管道类 are skipped, so the walk never goes back into pipe
                ' segments, and that includes the segment it started from.
                If acceFamilyModel_t.AccessType = AccessoriesType.管道类 Then Continue For
                ' Each neighbour is tested against the Or of this fitting's type and that
                ' neighbour's type only.
                Dim acceType As AccessoriesType = acceFamilyModel.AccessType Or acceFamilyModel_t.AccessType
                ' For example, if the combined type is 1 and typeList holds 1, 3 and 4: 1 is
                ' dropped because it is equal, 3 And 1 = 1 so 3 is kept, and 4 And 1 = 0 so 4 is
                ' dropped. The result is {3}.
                filAcceTypeList = FiltrateExcludeAccessType(acceType, typeList)
                If IsExistAccessType(acceType, typeList) Then
                    If acceFamilyModel.IsTransitionConnectOther(acceType) Then '大小头或变径时，指定类型相连接的计算方式是全部长度
                        acceFamilyModel.ReplaceJSReturnsFormula(ReturnsSingleFormula(acceFamilyModel.CtpName, ownLen, True),
                                                                ReturnsSingleFormula(acceFamilyModel.CtpName,
                                                                                     acceFamilyModel.Length, True))
                        ' For a reducer or transition joined to another listed type, the partial
                        ' length is swapped for the full fitting length, matching the formula
                        ' term replaced just above; nested lengths already added are kept.
                        lenAndLevel = lenAndLevel - ownLen + acceFamilyModel.Length
                        ' After the swap, ownLen holds the full length. A second matching
                        ' neighbour therefore subtracts and adds the same value, and replaces a
                        ' formula term with an identical one, so the result does not change again.
                        ownLen = acceFamilyModel.Length
                    End If
                    ' Recurses with this fitting as the new parent, so the neighbour is measured
                    ' against it. Only the shorter filtered list is passed down.
                    l = ConnectingAccessType(acceFamilyModel, acceFamilyModel_t, filAcceTypeList)

                    ' The neighbour is registered on the caller's element, not on this fitting. At
                    ' the top level that is the segment copy, so fittings two steps away also end
                    ' up in LineLength's AccessoriesList.
                    pipeElem.AccessoriesList.Add(acceFamilyModel_t)
                    acceFamilyModel.CumsumReturnsFormula(acceFamilyModel_t.JSReturnsFormula)

                    ' Adds the neighbour's whole chained length to the running total for this
                    ' fitting.
                    lenAndLevel = lenAndLevel + l
                End If
            Next
        End If

        Return lenAndLevel
    End Function

    ''' <summary>
    ''' An exact membership test on the combined flag value, not a bit test.
    ''' </summary>
    Friend Function IsExistAccessType(type As AccessoriesType, list As List(Of AccessoriesType)) As Boolean
        Return list.Contains(type)
    End Function

    ''' <summary>
    ''' Keeps only the entries that are strict supersets of type's bits, with every bit of type set
    ''' and at least one more. An entry equal to type is always left out.
    ''' </summary>
    Friend Function FiltrateExcludeAccessType(type As AccessoriesType, typeList As List(Of AccessoriesType)) _
        As List(Of AccessoriesType)
        Dim typeNewList As New List(Of AccessoriesType)
        For Each ty As AccessoriesType In typeList
            If ty = type Then Continue For

            If type = (ty And type) Then
                typeNewList.Add(ty)
            End If
        Next
        Return typeNewList
    End Function

    Protected Function CurrLineLength() As Double
        ' Reads the length from the element on every call when there is one. Length and LineLength
        ' both come through here, so the cached field is refreshed each time.
        If CurrElement IsNot Nothing Then _length = PeltaTia.PipeElemCommonClass.PipeLength(CurrElement)
        Return _length
    End Function

    ''' <summary>
    ''' Builds one SingleRealityModel per rule item for this element, using the rule and parameter
    ''' lists unfiltered. Items 1, 2, 3, 13, 14, 15, 16, 21, 22 and 23 are added at most once.
    ''' Derived items first find or create the item 1 model and read its Quantity. Items 21 to 23
    ''' create their own prerequisites on demand, so the order of rules in rList does not change the
    ''' output. A prerequisite built earlier makes its own later rule a no-op.
    ''' </summary>
    Friend Overridable Function RulesParameter1(rList As List(Of CalcuRulesModel),
                                                pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        Dim ruleList As List(Of CalcuRulesModel) = rList
        Dim paramList As List(Of CalculationParametersModel) = pList
        Dim formula As String = String.Empty
        Dim model As SingleRealityModel
        Dim resultList As New List(Of SingleRealityModel)

        For Each ruleItem As CalcuRulesModel In ruleList
            Select Case ruleItem.CalcuItem
                Case CType(1, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum)) Then
                        ' The length formula is the segment term plus the terms of the listed
                        ' fittings chosen by this rule's ChangeValue, followed by the adjustment
                        ' from other accessories.
                        formula = GetCalcuRuelesAndCalcuParametersResultLength(ruleItem, paramList)
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                Case CType(2, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(2, CalcuItemEnum)) Then
                        ' Item 2 uses the same length formula as item 1, recorded under its own
                        ' item code.
                        formula = GetCalcuRuelesAndCalcuParametersResultLength(ruleItem, paramList)
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(2, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                Case CType(3, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(3, CalcuItemEnum)) Then
                        ' Reuses the item 1 model if there is one. Otherwise item 1 is created
                        ' from this item 3 rule, so its fitting terms follow item 3's ChangeValue,
                        ' and a later item 1 rule will not replace it.
                        model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                        If model Is Nothing Then
                            formula = GetCalcuRuelesAndCalcuParametersResultLength(ruleItem, paramList)
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = formula
                            resultList.Add(model)
                        End If
                        Dim diameter As Double = 0
                        If PropertyDic.ContainsKey("") Then
                            ' A missing key or a value that does not parse leaves diameter at 0,
                            ' since TryParse writes 0 on failure. The value is converted before it
                            ' goes into the formula.
                            Double.TryParse(PropertyDic(""), diameter)
                            diameter = ToMiUnit(diameter)
                        End If
                        ' Math.Round(Math.PI, 3) gives 3.142. Diameter and the item 1 Quantity
                        ' follow it as format arguments.
                        formula = String.Format("", Math.Round(Math.PI, 3), diameter, model.Quantity)
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(3, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                ' Item 16 reads two sizes in the same way as the diameter above, each converted
                ' and set to 0 when the key is missing or the value does not parse.
                Case CType(16, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(16, CalcuItemEnum)) Then
                        model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                        If model Is Nothing Then
                            formula = GetCalcuRuelesAndCalcuParametersResultLength(ruleItem, paramList)
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = formula
                            resultList.Add(model)
                        End If
                        Dim firstSize As Double = 0
                        If PropertyDic.ContainsKey("") Then
                            Double.TryParse(PropertyDic(""), firstSize)
                            firstSize = ToMiUnit(firstSize)
                        End If
                        Dim secondSize As Double = 0
                        If PropertyDic.ContainsKey("") Then
                            Double.TryParse(PropertyDic(""), secondSize)
                            secondSize = ToMiUnit(secondSize)
                        End If
                        ' Passes secondSize twice, after 3.142 and firstSize, with the item 1
                        ' Quantity last.
                        formula = String.Format("", Math.Round(Math.PI, 3), firstSize, secondSize, secondSize, model.Quantity)
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(16, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                ' Item 15 reads the same pair of sizes as item 16, but passes each one only once.
                Case CType(15, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(15, CalcuItemEnum)) Then
                        model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                        If model Is Nothing Then
                            formula = GetCalcuRuelesAndCalcuParametersResultLength(ruleItem, paramList)
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = formula
                            resultList.Add(model)
                        End If
                        Dim firstSize As Double = 0
                        If PropertyDic.ContainsKey("") Then
                            Double.TryParse(PropertyDic(""), firstSize)
                            firstSize = ToMiUnit(firstSize)
                        End If
                        Dim secondSize As Double = 0
                        If PropertyDic.ContainsKey("") Then
                            Double.TryParse(PropertyDic(""), secondSize)
                            secondSize = ToMiUnit(secondSize)
                        End If
                        ' Argument order is 3.142, firstSize, secondSize, then the item 1
                        ' Quantity.
                        formula = String.Format("", Math.Round(Math.PI, 3), firstSize, secondSize, model.Quantity)
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(15, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                ' Item 14 multiplies before formatting. For example, a converted diameter of 0.1
                ' gives 3.142 × 0.1 = 0.3142 as the first argument.
                Case CType(14, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(14, CalcuItemEnum)) Then
                        model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                        If model Is Nothing Then
                            formula = GetCalcuRuelesAndCalcuParametersResultLength(ruleItem, paramList)
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = formula
                            resultList.Add(model)
                        End If
                        Dim diameter As Double = 0
                        If PropertyDic.ContainsKey("") Then
                            Double.TryParse(PropertyDic(""), diameter)
                            diameter = ToMiUnit(diameter)
                        End If
                        formula = String.Format("", Math.Round(Math.PI, 3) * diameter, model.Quantity)
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(14, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                ' Item 13 needs no length. Its formula is a fixed string and does not depend on
                ' item 1.
                Case CType(13, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(13, CalcuItemEnum)) Then
                        formula = ""
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(13, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                ' Item 21 needs a width and a level, each from either the project's ProjectInfo or
                ' the element's property dictionary, and each divided by 1000. For example, 800
                ' becomes 0.8. A project value that IsNumeric rejects leaves the figure at 0.
                Case CType(21, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(21, CalcuItemEnum)) Then
                        Dim projectDoc As ProjectDocument3D = AZCommInit.CommInit.ProjectDocment3DManager
                        Dim width As Double = 0
                        If GetPropertyDicByValue("") = "" Then
                            If IsNumeric(projectDoc.ProjectInfo.Width) Then width = CDbl(projectDoc.ProjectInfo.Width) / 1000
                        Else
                            width = GetPropertyDicByValueToDouble("") / 1000
                        End If
                        Dim level As Double = 0
                        If GetPropertyDicByValue("") = "" Then
                            If IsNumeric(projectDoc.ProjectInfo.Level) Then level = CDbl(projectDoc.ProjectInfo.Level) / 1000
                        Else
                            level = GetPropertyDicByValueToDouble("") / 1000
                        End If
                        Dim layValue As String = GetPropertyDicByValue("")
                        ' A full formula is built only when the width and level are both nonzero
                        ' and the lay value matches. Otherwise a model with an empty formula is
                        ' still added, so the item 21 code always appears once in the output.
                        If width <> 0 AndAlso level <> 0 AndAlso layValue = "" Then
                            Dim diameter As Double = 0
                            If PropertyDic.ContainsKey("") Then
                                Double.TryParse(PropertyDic(""), diameter)
                                diameter = ToMiUnit(diameter)
                            End If
                            model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                            If model Is Nothing Then
                                formula = GetCalcuRuelesAndCalcuParametersResultLength(ruleItem, paramList)
                                model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                                model.Formula = formula
                                resultList.Add(model)
                            End If
                            ' Arguments are the converted diameter, the width, the item 1 Quantity
                            ' and the level, in that order.
                            formula = String.Format("", diameter, width, model.Quantity, level)
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(21, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = formula
                            resultList.Add(model)
                        Else
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(21, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = ""
                            resultList.Add(model)
                        End If
                    End If

                ' Item 22 takes its width, level and lay value the same way as item 21, and
                ' applies the same nonzero-and-match gate.
                Case CType(22, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(22, CalcuItemEnum)) Then
                        Dim projectDoc As ProjectDocument3D = AZCommInit.CommInit.ProjectDocment3DManager
                        Dim width As Double = 0
                        If GetPropertyDicByValue("") = "" Then
                            If IsNumeric(projectDoc.ProjectInfo.Width) Then width = CDbl(projectDoc.ProjectInfo.Width) / 1000
                        Else
                            width = GetPropertyDicByValueToDouble("") / 1000
                        End If
                        Dim level As Double = 0
                        If GetPropertyDicByValue("") = "" Then
                            If IsNumeric(projectDoc.ProjectInfo.Level) Then level = CDbl(projectDoc.ProjectInfo.Level) / 1000
                        Else
                            level = GetPropertyDicByValueToDouble("") / 1000
                        End If
                        Dim layValue As String = GetPropertyDicByValue("")
                        If width <> 0 AndAlso level <> 0 AndAlso layValue = "" Then
                            Dim diameter As Double = 0
                            If PropertyDic.ContainsKey("") Then
                                Double.TryParse(PropertyDic(""), diameter)
                                diameter = ToMiUnit(diameter)
                            End If
                            model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                            If model Is Nothing Then
                                formula = GetCalcuRuelesAndCalcuParametersResultLength(ruleItem, paramList)
                                model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                                model.Formula = formula
                                resultList.Add(model)
                            End If
                            ' Needs the item 21 model's Quantity. If item 21 has not been produced
                            ' yet, it is built here with item 21's own formula arguments, and a
                            ' later item 21 rule then adds nothing.
                            Dim excavationModel As SingleRealityModel = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(21, CalcuItemEnum))
                            If excavationModel Is Nothing Then
                                formula = String.Format("", diameter, width, model.Quantity, level)
                                excavationModel = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(21, CalcuItemEnum), PropertyDic, 0L)
                                excavationModel.Formula = formula
                                resultList.Add(excavationModel)
                            End If
                            ' The item 21 Quantity is rounded to 3 decimals. It is followed by
                            ' 3.142, the diameter twice, and the item 1 Quantity.
                            formula = String.Format("", Math.Round(excavationModel.Quantity, 3), Math.Round(Math.PI, 3), diameter, diameter, model.Quantity)
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(22, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = formula
                            resultList.Add(model)
                        Else
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(22, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = ""
                            resultList.Add(model)
                        End If
                    End If

                ' Item 23 has the same gate as items 21 and 22. It depends on both the item 21 and
                ' the item 22 models, and creates whichever is missing with the same arguments
                ' those items use.
                Case CType(23, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(23, CalcuItemEnum)) Then
                        Dim projectDoc As ProjectDocument3D = AZCommInit.CommInit.ProjectDocment3DManager
                        Dim width As Double = 0
                        If GetPropertyDicByValue("") = "" Then
                            If IsNumeric(projectDoc.ProjectInfo.Width) Then width = CDbl(projectDoc.ProjectInfo.Width) / 1000
                        Else
                            width = GetPropertyDicByValueToDouble("") / 1000
                        End If
                        Dim level As Double = 0
                        If GetPropertyDicByValue("") = "" Then
                            If IsNumeric(projectDoc.ProjectInfo.Level) Then level = CDbl(projectDoc.ProjectInfo.Level) / 1000
                        Else
                            level = GetPropertyDicByValueToDouble("") / 1000
                        End If
                        Dim layValue As String = GetPropertyDicByValue("")
                        If width <> 0 AndAlso level <> 0 AndAlso layValue = "" Then
                            Dim diameter As Double = 0
                            If PropertyDic.ContainsKey("") Then
                                Double.TryParse(PropertyDic(""), diameter)
                                diameter = ToMiUnit(diameter)
                            End If
                            model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                            If model Is Nothing Then
                                formula = GetCalcuRuelesAndCalcuParametersResultLength(ruleItem, paramList)
                                model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                                model.Formula = formula
                                resultList.Add(model)
                            End If
                            Dim excavationModel As SingleRealityModel = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(21, CalcuItemEnum))
                            If excavationModel Is Nothing Then
                                formula = String.Format("", diameter, width, model.Quantity, level)
                                excavationModel = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(21, CalcuItemEnum), PropertyDic, 0L)
                                excavationModel.Formula = formula
                                resultList.Add(excavationModel)
                            End If
                            Dim backfillModel As SingleRealityModel = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(22, CalcuItemEnum))
                            If backfillModel Is Nothing Then
                                formula = String.Format("", Math.Round(excavationModel.Quantity, 3), Math.Round(Math.PI, 3), diameter, diameter, model.Quantity)
                                backfillModel = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(22, CalcuItemEnum), PropertyDic, 0L)
                                backfillModel.Formula = formula
                                resultList.Add(backfillModel)
                            End If
                            ' Only the two rounded quantities, from the item 21 and item 22
                            ' models, go into this formula.
                            formula = String.Format("", Math.Round(excavationModel.Quantity, 3), Math.Round(backfillModel.Quantity, 3))
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(23, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = formula
                            resultList.Add(model)
                        Else
                            model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(23, CalcuItemEnum), PropertyDic, 0L)
                            model.Formula = ""
                            resultList.Add(model)
                        End If
                    End If

                ' Items 18, 19 and 20 are not deduplicated: every such rule adds another model.
                ' The count is the last numeric value found among the element parameters with the
                ' matching definition name, or 0 if none is found. CurrElement must be set.
                Case CType(18, CalcuItemEnum)
                    Dim count As Integer = 0
                    For Each param As Parameter In CurrElement.Parameters
                        If param.Definition.Name = "" Then
                            If IsNumeric(param.AsString()) Then count = CInt(param.AsString())
                        End If
                    Next
                    model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(18, CalcuItemEnum), PropertyDic, 0L)
                    model.Formula = count.ToString()
                    resultList.Add(model)

                Case CType(19, CalcuItemEnum)
                    Dim count As Integer = 0
                    For Each param As Parameter In CurrElement.Parameters
                        If param.Definition.Name = "" Then
                            If IsNumeric(param.AsString()) Then count = CInt(param.AsString())
                        End If
                    Next
                    model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(19, CalcuItemEnum), PropertyDic, 0L)
                    model.Formula = count.ToString()
                    resultList.Add(model)

                Case CType(20, CalcuItemEnum)
                    Dim count As Integer = 0
                    For Each param As Parameter In CurrElement.Parameters
                        If param.Definition.Name = "" Then
                            If IsNumeric(param.AsString()) Then count = CInt(param.AsString())
                        End If
                    Next
                    model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(20, CalcuItemEnum), PropertyDic, 0L)
                    model.Formula = count.ToString()
                    resultList.Add(model)
            End Select
        Next

        ' Fallback when there are no rules but there are parameters. An item 1 rule is made on the
        ' spot, so accessory adjustments still produce a length record.
        If ruleList.Count = 0 AndAlso paramList.Count > 0 Then
            Dim defaultRule As New CalcuRulesModel With {.CalcuItem = CType(1, CalcuItemEnum), .ChangeValue = ""}
            If Not resultList.Any(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum)) Then
                formula = GetCalcuRuelesAndCalcuParametersResultLength(defaultRule, paramList)
                model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                model.Formula = formula
                resultList.Add(model)
            End If
        End If
        Return resultList
    End Function

    ''' <summary>
    ''' Keeps only rules and parameters whose specialty name and CptName match this element's
    ''' ProfessionalTypes and CtpType. The length comes from parentLength, not from the fitting
    ''' walk, so AccessoriesList is not read. Other-accessory adjustments are still appended.
    ''' </summary>
    Friend Overridable Function RulesParameter1(rList As List(Of CalcuRulesModel),
                                                pList As List(Of CalculationParametersModel),
                                                parentLength As Double) As List(Of SingleRealityModel)
        Dim ruleList As List(Of CalcuRulesModel) = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim paramList As List(Of CalculationParametersModel) = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim formula As String = String.Empty
        Dim model As SingleRealityModel
        Dim resultList As New List(Of SingleRealityModel)

        For Each ruleItem As CalcuRulesModel In ruleList
            Select Case ruleItem.CalcuItem
                Case CType(1, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum)) Then
                        formula = GetCalcuRuelesAndCalcuParametersResultLength(parentLength, paramList)
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                Case CType(2, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(2, CalcuItemEnum)) Then
                        formula = GetCalcuRuelesAndCalcuParametersResultLength(parentLength, paramList)
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(2, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                ' Item 3 is not deduplicated in this overload, so each item 3 rule adds another
                ' item 3 model. Item 1 is created at most once.
                Case CType(3, CalcuItemEnum)
                    model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                    If model Is Nothing Then
                        formula = GetCalcuRuelesAndCalcuParametersResultLength(parentLength, paramList)
                        model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If
                    Dim diameter As Double = 0
                    ' Uses CDbl rather than TryParse, so the property value has to be numeric when
                    ' the key exists. A missing key leaves the diameter at 0.
                    If PropertyDic.ContainsKey("") Then diameter = ToMiUnit(CDbl(PropertyDic("")))
                    formula = String.Format("", Math.Round(Math.PI, 3), diameter, model.Quantity)
                    model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(3, CalcuItemEnum), PropertyDic, 0L)
                    model.Formula = formula
                    resultList.Add(model)
            End Select
        Next

        ' Same fallback as the other overload, but it uses the filtered lists and parentLength.
        If ruleList.Count = 0 AndAlso paramList.Count > 0 Then
            If Not resultList.Any(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum)) Then
                formula = GetCalcuRuelesAndCalcuParametersResultLength(parentLength, paramList)
                model = New SingleRealityModel(CurrElement.Id.IntegerValue, CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, 0L)
                model.Formula = formula
                resultList.Add(model)
            End If
        End If
        Return resultList
    End Function

    ''' <summary>
    ''' Builds formula strings and also evaluates them through ReplaceAndCompute, returning
    ''' CalcuRulesFormula records. Only items 1, 2 and 3 are handled, and the lists are not
    ''' filtered. The getFormula lambda builds the same string that
    ''' GetCalcuRuelesAndCalcuParametersResultLength builds from a rule item.
    ''' </summary>
    Friend Overridable Function RulesParameter(rList As List(Of CalcuRulesModel),
                                               pList As List(Of CalculationParametersModel)) As List(Of CalcuRulesFormula)
        Dim e As String = String.Empty
        Dim formulaModel As CalcuRulesFormula
        Dim resultList As New List(Of CalcuRulesFormula)
        Dim getFormula As Func(Of CalcuRulesModel, String) =
            Function(item As CalcuRulesModel) As String
                Dim a As String = RulesOperationLength(item, Nothing)
                a = CumsumReturnsFormula(a, OtherAccessoriesCalculationParametersToString(OtherAccessoriesList, pList))
                Return a
            End Function

        For Each ruleItem As CalcuRulesModel In rList
            Select Case ruleItem.CalcuItem
                Case CType(1, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ItemName = CType(1, CalcuItemEnum)) Then
                        e = getFormula(ruleItem)
                        ' The values for items 1 and 2 are stored unrounded. The item 3 value and
                        ' the fallback value are rounded to 3 decimals.
                        formulaModel = New CalcuRulesFormula With {.ItemName = CType(1, CalcuItemEnum), .FormulaString = e, .FormulaValue = ReplaceAndCompute(e)}
                        resultList.Add(formulaModel)
                    End If

                Case CType(2, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ItemName = CType(2, CalcuItemEnum)) Then
                        e = getFormula(ruleItem)
                        formulaModel = New CalcuRulesFormula With {.ItemName = CType(2, CalcuItemEnum), .FormulaString = e, .FormulaValue = ReplaceAndCompute(e)}
                        resultList.Add(formulaModel)
                    End If

                Case CType(3, CalcuItemEnum)
                    ' Item 3 takes the evaluated FormulaValue of item 1 as a number, creating item
                    ' 1 first if needed. Item 3 itself is not deduplicated.
                    formulaModel = resultList.FirstOrDefault(Function(x) x.ItemName = CType(1, CalcuItemEnum))
                    If formulaModel Is Nothing Then
                        e = getFormula(ruleItem)
                        formulaModel = New CalcuRulesFormula With {.ItemName = CType(1, CalcuItemEnum), .FormulaString = e, .FormulaValue = ReplaceAndCompute(e)}
                        resultList.Add(formulaModel)
                    End If
                    Dim diameter As Double = 0
                    ' Reads the diameter through GetPropertyToInteger here, while the parentLength
                    ' overload uses GetPropertyToDouble.
                    If PropertyDic.ContainsKey("") Then diameter = ToMiUnit(GetPropertyToInteger(""))
                    e = String.Format("", Math.Round(Math.PI, 3), diameter, formulaModel.FormulaValue)
                    resultList.Add(New CalcuRulesFormula With {.ItemName = CType(3, CalcuItemEnum), .FormulaString = e, .FormulaValue = Math.Round(ReplaceAndCompute(e), 3)})
            End Select
        Next

        ' With no rules and some parameters, an item 1 record is built from a default rule, as in
        ' RulesParameter1.
        If rList.Count = 0 AndAlso pList.Count > 0 Then
            Dim defaultRule As New CalcuRulesModel With {.CalcuItem = CType(1, CalcuItemEnum), .ChangeValue = ""}
            If Not resultList.Any(Function(x) x.ItemName = CType(1, CalcuItemEnum)) Then
                e = getFormula(defaultRule)
                resultList.Add(New CalcuRulesFormula With {.ItemName = CType(1, CalcuItemEnum), .FormulaString = e, .FormulaValue = Math.Round(ReplaceAndCompute(e), 3)})
            End If
        End If
        Return resultList
    End Function

    ''' <summary>
    ''' Like the overload above, but it filters both lists to this element's specialty and CtpType,
    ''' and builds every length from parentLength. Fittings do not contribute.
    ''' </summary>
    Friend Overridable Function RulesParameter(rList As List(Of CalcuRulesModel),
                                               pList As List(Of CalculationParametersModel),
                                               parentLength As Double) As List(Of CalcuRulesFormula)
        Dim ruleList As List(Of CalcuRulesModel) = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim paramList As List(Of CalculationParametersModel) = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim formula As String = String.Empty
        Dim formulaModel As CalcuRulesFormula
        Dim resultList As New List(Of CalcuRulesFormula)

        For Each ruleItem As CalcuRulesModel In ruleList
            Select Case ruleItem.CalcuItem
                Case CType(1, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ItemName = CType(1, CalcuItemEnum)) Then
                        formula = GetCalcuRuelesAndCalcuParametersResultLength(parentLength, paramList)
                        formulaModel = New CalcuRulesFormula With {.ItemName = CType(1, CalcuItemEnum), .FormulaString = formula, .FormulaValue = ReplaceAndCompute(formula)}
                        resultList.Add(formulaModel)
                    End If

                Case CType(2, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ItemName = CType(2, CalcuItemEnum)) Then
                        formula = GetCalcuRuelesAndCalcuParametersResultLength(parentLength, paramList)
                        formulaModel = New CalcuRulesFormula With {.ItemName = CType(2, CalcuItemEnum), .FormulaString = formula, .FormulaValue = ReplaceAndCompute(formula)}
                        resultList.Add(formulaModel)
                    End If

                ' Item 3 reuses item 1's evaluated value, or creates item 1 first. Each item 3
                ' rule appends another record.
                Case CType(3, CalcuItemEnum)
                    formulaModel = resultList.FirstOrDefault(Function(x) x.ItemName = CType(1, CalcuItemEnum))
                    If formulaModel Is Nothing Then
                        formula = GetCalcuRuelesAndCalcuParametersResultLength(parentLength, paramList)
                        formulaModel = New CalcuRulesFormula With {.ItemName = CType(1, CalcuItemEnum), .FormulaString = formula, .FormulaValue = ReplaceAndCompute(formula)}
                        resultList.Add(formulaModel)
                    End If
                    Dim diameter As Double = 0
                    If PropertyDic.ContainsKey("") Then diameter = ToMiUnit(GetPropertyToDouble(""))
                    formula = String.Format("", Math.Round(Math.PI, 3), diameter, formulaModel.FormulaValue)
                    resultList.Add(New CalcuRulesFormula With {.ItemName = CType(3, CalcuItemEnum), .FormulaString = formula, .FormulaValue = Math.Round(ReplaceAndCompute(formula), 3)})
            End Select
        Next

        If ruleList.Count = 0 AndAlso paramList.Count > 0 Then
            If Not resultList.Any(Function(x) x.ItemName = CType(1, CalcuItemEnum)) Then
                formula = GetCalcuRuelesAndCalcuParametersResultLength(parentLength, paramList)
                resultList.Add(New CalcuRulesFormula With {.ItemName = CType(1, CalcuItemEnum), .FormulaString = formula, .FormulaValue = Math.Round(ReplaceAndCompute(formula), 3)})
            End If
        End If
        Return resultList
    End Function

    ''' <summary>
    ''' For elements flagged IsIncorporeity. Only the filtered rules are used, and pList is never
    ''' read, so there are no fitting or accessory terms. Every length is the element's current raw
    ''' length passed to ReturnsSingleFormula with False, where the other paths pass True. The model
    ''' is keyed by CurrElementId rather than a Revit element id.
    ''' </summary>
    Friend Overridable Function RulesParameterIncorporeity(rList As List(Of CalcuRulesModel),
                                                           pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        Dim ruleList As List(Of CalcuRulesModel) = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
        Dim formula As String = String.Empty
        Dim model As SingleRealityModel
        Dim resultList As New List(Of SingleRealityModel)

        For Each ruleItem As CalcuRulesModel In ruleList
            Select Case ruleItem.CalcuItem
                Case CType(1, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum)) Then
                        formula = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        model = New SingleRealityModel(CInt(CurrElementId), CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, IsIncorporeity, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                Case CType(2, CalcuItemEnum)
                    If Not resultList.Any(Function(x) x.ComputeItemName = CType(2, CalcuItemEnum)) Then
                        formula = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        model = New SingleRealityModel(CInt(CurrElementId), CSByte(FloorNumber), SystemId, PropertyHashCode, CType(2, CalcuItemEnum), PropertyDic, IsIncorporeity, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If

                ' Items 3 and 14 are not deduplicated here. Items 1, 2 and 13 are added at most
                ' once.
                Case CType(3, CalcuItemEnum)
                    model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                    If model Is Nothing Then
                        formula = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        model = New SingleRealityModel(CInt(CurrElementId), CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, IsIncorporeity, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If
                    Dim diameter As Double = 0
                    ' As elsewhere, a missing key leaves the diameter at 0, and the value is
                    ' converted before formatting.
                    If PropertyDic.ContainsKey("") Then diameter = ToMiUnit(GetPropertyToDouble(""))
                    formula = String.Format("", Math.Round(Math.PI, 3), diameter, model.Quantity)
                    model = New SingleRealityModel(CInt(CurrElementId), CSByte(FloorNumber), SystemId, PropertyHashCode, CType(3, CalcuItemEnum), PropertyDic, IsIncorporeity, 0L)
                    model.Formula = formula
                    resultList.Add(model)

                Case CType(14, CalcuItemEnum)
                    model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(1, CalcuItemEnum))
                    If model Is Nothing Then
                        formula = ReturnsSingleFormula(CtpName, CurrLineLength(), False)
                        model = New SingleRealityModel(CInt(CurrElementId), CSByte(FloorNumber), SystemId, PropertyHashCode, CType(1, CalcuItemEnum), PropertyDic, IsIncorporeity, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If
                    Dim diameter As Double = 0
                    If PropertyDic.ContainsKey("") Then diameter = ToMiUnit(GetPropertyToDouble(""))
                    formula = String.Format("", Math.Round(Math.PI, 3) * diameter, model.Quantity)
                    model = New SingleRealityModel(CInt(CurrElementId), CSByte(FloorNumber), SystemId, PropertyHashCode, CType(14, CalcuItemEnum), PropertyDic, IsIncorporeity, 0L)
                    model.Formula = formula
                    resultList.Add(model)

                Case CType(13, CalcuItemEnum)
                    model = resultList.FirstOrDefault(Function(x) x.ComputeItemName = CType(13, CalcuItemEnum))
                    If model Is Nothing Then
                        formula = ""
                        model = New SingleRealityModel(CInt(CurrElementId), CSByte(FloorNumber), SystemId, PropertyHashCode, CType(13, CalcuItemEnum), PropertyDic, IsIncorporeity, 0L)
                        model.Formula = formula
                        resultList.Add(model)
                    End If
            End Select
        Next
        Return resultList
    End Function

    ''' <summary>
    ''' Passes straight through to the two-argument RulesParameter.
    ''' </summary>
    Friend Overridable Function AllCalculatedQuantityRulesParameter(rList As List(Of CalcuRulesModel),
                                                                    pList As List(Of CalculationParametersModel)) As List(Of CalcuRulesFormula)
        Dim a As List(Of CalcuRulesFormula) = RulesParameter(rList, pList)
        Return a
    End Function

    Friend Overridable Function AllCalculatedQuantityRulesParameter1(rList As List(Of CalcuRulesModel),
                                                                     pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        Dim a As List(Of SingleRealityModel)
        ' IsIncorporeity decides which builder runs. If the builder returns no records,
        ' DefaultCalcuRulesFormula1 supplies them, so this method never hands back an empty list
        ' from an empty rule set.
        If MyBase.IsIncorporeity Then
            a = RulesParameterIncorporeity(rList, pList)
        Else
            a = RulesParameter1(rList, pList)
        End If
        If a.Count = 0 Then a = DefaultCalcuRulesFormula1()
        Return a
    End Function

    Friend Overridable Function GetCalcuRuelesAndCalcuParametersResultLength(item As CalcuRulesModel,
                                                                             pList As List(Of CalculationParametersModel)) As String
        ' The segment term plus the terms for the listed fittings chosen by item.ChangeValue, with
        ' the other-accessory adjustment appended.
        Dim a As String = RulesOperationLength(item, Nothing)
        a = CumsumReturnsFormula(a, OtherAccessoriesCalculationParametersToString(OtherAccessoriesList, pList))
        Return a
    End Function

    Friend Overridable Function GetCalcuRuelesAndCalcuParametersResultLength(calcuRulesLength As Double,
                                                                             pList As List(Of CalculationParametersModel)) As String
        ' Uses a given length instead of CurrLineLength and ignores fittings, then appends the
        ' same other-accessory adjustment.
        Dim a As String = ReturnsSingleFormula(CtpName, calcuRulesLength, True)
        a = CumsumReturnsFormula(a, OtherAccessoriesCalculationParametersToString(OtherAccessoriesList, pList))
        Return a
    End Function

    Protected Function ReplaceAndCompute(jsStr As String) As Double
        ' CutStr runs on the string first, then the string is evaluated as an arithmetic
        ' expression.
        CutStr(jsStr)
        Return Compute(jsStr)
    End Function

    Private Function MathEvalFunction(match As Match) As String
        Dim a As String = String.Empty
        Return a
    End Function

    Friend Overridable Function OtherAccessoriesCalculationParametersToString(list As List(Of AccessoriesFamily),
                                                                              paramList As List(Of CalculationParametersModel)) As String
        ' A positive sum and a negative sum are formatted separately, each after conversion. A sum
        ' of exactly 0 adds nothing, so the result stays empty.
        Dim a As String = String.Empty
        Dim value As Double = OtherAccessoriesCalculationParameters(list, paramList)
        If value > 0 Then
            a = CumsumReturnsFormula(a, String.Format("", ToMiUnit(value)))
        ElseIf value < 0 Then
            a = CumsumReturnsFormula(a, String.Format("", ToMiUnit(value)))
        End If
        Return a
    End Function

    Friend Overridable Function OtherAccessoriesCalculationParameters(list As List(Of AccessoriesFamily),
                                                                      pList As List(Of CalculationParametersModel)) As Double
        Dim result As Double = 0
        For Each acce As AccessoriesFamily In list
            ' Every matching parameter and accessory adds its value to result. No match gives 0.
            For Each param As CalculationParametersModel In pList.Where(Function(x) x.RulesClassificationName = acce.CtpType)
                ' A parameter with no attribute names applies to every accessory of its class.
                ' AttributeName requires a matching property value on this segment, and
                ' RulesAttributeName requires one on the accessory. For example, two accessories
                ' that each match one parameter whose ChangeValue evaluates to 50 give a total of
                ' 100.
                If String.IsNullOrEmpty(param.AttributeName) AndAlso String.IsNullOrEmpty(param.RulesAttributeName) Then
                    result += ReservedValueCompare(Me, acce, param.ChangeValue)
                ElseIf String.IsNullOrEmpty(param.AttributeName) Then
                    If String.IsNullOrEmpty(param.RulesAttributeName) Then
                        result += ReservedValueCompare(Me, acce, param.ChangeValue)
                    ElseIf PropertyValueCompare(acce, param.RulesAttributeName, param.RulesAttributeValue) Then
                        result += ReservedValueCompare(Me, acce, param.ChangeValue)
                    End If
                Else
                    If PropertyValueCompare(Me, param.AttributeName, param.AttributeValue) Then
                        If String.IsNullOrEmpty(param.RulesAttributeName) Then
                            result += ReservedValueCompare(Me, acce, param.ChangeValue)
                        ElseIf PropertyValueCompare(acce, param.RulesAttributeName, param.RulesAttributeValue) Then
                            result += ReservedValueCompare(Me, acce, param.ChangeValue)
                        End If
                    End If
                End If
            Next
        Next
        Return result
    End Function

    Protected Overridable Function ReservedValueCompare(m As BasicsFamily, other As BasicsFamily, resValue As String) As Double
        ' An empty or null value contributes 0. Otherwise the patterns are tried in a fixed order:
        ' number, accessory, percent, line, self. The first one that matches decides how the value
        ' is computed.
        If String.IsNullOrEmpty(resValue) Then Return 0

        Dim selfRegex As New Regex("")
        Dim accessoryRegex As New Regex("")
        Dim numberRegex As New Regex("")
        Dim lineRegex As New Regex("")
        Dim percentRegex As New Regex("")
        Dim percentValueRegex As New Regex("")
        Dim result As Double = 0

        If numberRegex.IsMatch(resValue) Then
            ' A plain number is taken as it is, with no conversion.
            result = CDbl(resValue)
        ElseIf accessoryRegex.IsMatch(resValue) Then
            Dim acce As AccessoriesFamily = DirectCast(other, AccessoriesFamily)
            If acce IsNot Nothing Then
                If acce.PropertyDic.ContainsKey("") Then
                    ' Upper-cases the text and replaces placeholders with the accessory's property
                    ' values. When a key is missing, its placeholder is replaced with a fixed
                    ' text, and the resulting expression is then evaluated.
                    resValue = resValue.ToUpper().Replace("", acce.PropertyDic(""))
                Else
                    resValue = resValue.ToUpper().Replace("", "")
                End If
                If acce.PropertyDic.ContainsKey("") Then
                    resValue = resValue.ToUpper().Replace("", acce.PropertyDic(""))
                Else
                    resValue = resValue.ToUpper().Replace("", "")
                End If
                result = Compute(resValue)
            End If
        ElseIf percentRegex.IsMatch(resValue) Then
            ' Replaces the percentage with its fraction and a placeholder with the segment's
            ' current raw length before evaluating. For example, 5% becomes 0.05 through GetSZ.
            resValue = resValue.ToUpper().Replace("", "")
            Dim line As LineBaseFamily = DirectCast(m, LineBaseFamily)
            If line IsNot Nothing Then
                Dim percentMatch As Match = percentValueRegex.Match(resValue)
                Dim replaced As String = percentValueRegex.Replace(resValue, CStr(GetSZ(percentMatch.ToString())))
                resValue = replaced.Replace("", CStr(line.CurrLineLength()))
                result = Compute(resValue)
            End If
        ElseIf lineRegex.IsMatch(resValue) Then
            Dim acce As AccessoriesFamily = DirectCast(other, AccessoriesFamily)
            If acce IsNot Nothing Then
                ' Only the first placeholder found is filled, from this segment's own properties,
                ' not the accessory's. The expression is evaluated afterwards.
                If resValue.ToUpper().Contains("") AndAlso m.PropertyDic.ContainsKey("") Then
                    resValue = resValue.ToUpper().Replace("", m.PropertyDic(""))
                ElseIf resValue.ToUpper().Contains("") AndAlso m.PropertyDic.ContainsKey("") Then
                    resValue = resValue.ToUpper().Replace("", m.PropertyDic(""))
                End If
                result = Compute(resValue)
            End If
        ElseIf selfRegex.IsMatch(resValue) Then
            Dim acce As AccessoriesFamily = TryCast(m, AccessoriesFamily)
            If acce IsNot Nothing Then
            End If
        End If
        Return result
    End Function

    Public Function GetSZ(percent As String) As Double
        ' Strips trailing percent signs and divides by 100. For example, 12.5% gives 0.125. Text
        ' that does not parse gives 0.
        Dim numText As String = percent.ToString().TrimEnd("%"c)
        Dim value As Double = 0
        Double.TryParse(numText, value)
        Dim result As Double = value / 100
        Return result
    End Function

    Protected Function PropertyValueCompare(m As BasicsFamily, attrName As String, attrValue As String) As Boolean
        ' True only when the key exists and its stored string equals attrValue exactly. A missing
        ' key is false, not an error.
        Return m.PropertyDic.ContainsKey(attrName) AndAlso attrValue = m.PropertyDic(attrName)
    End Function

    ''' <summary>
    ''' Starts from the segment's own term. ChangeValue is parsed into a list of
    ''' IncreaseAndDecreaseEnum values. An empty or missing list, or one that contains 0, returns
    ''' just the segment term. Each fitting in AccessoriesList whose AccessType value is in that
    ''' list adds a term with its length converted.
    ''' </summary>
    Friend Overridable Function RulesOperationLength(item As CalcuRulesModel) As String
        Dim formula As String = String.Empty
        formula = ReturnsSingleFormula(CtpName, CurrLineLength(), True)
        Dim acce As AccessoriesFamily
        Dim typeList As List(Of IncreaseAndDecreaseEnum) = item.ToIncreaseAndDecreaseStringList(item.ChangeValue, "")

        If Not (typeList IsNot Nothing AndAlso typeList.Count <> 0) OrElse typeList.Contains(CType(0, IncreaseAndDecreaseEnum)) Then Return formula

        If AccessoriesList.Count > 0 Then
            For Each acce In AccessoriesList
                If typeList.Contains(acce.AccessType) Then
                    Select Case acce.AccessType
                        Case AccessoriesType.大小头, AccessoriesType.过渡件
                            ' A 大小头 or 过渡件 fitting between two elements that both pass
                            ' IsLocationCurve adds half its length; otherwise it adds its full
                            ' length. With one neighbour it adds its full length only if that
                            ' neighbour passes IsLocationCurve. Any other neighbour count adds
                            ' nothing. For example, length 0.4 between two curves adds
                            ' ToMiUnit(0.2).
                            If acce.ConnectingElements.Count = 2 Then
                                If acce.ConnectingElements(0).IsLocationCurve() AndAlso acce.ConnectingElements(1).IsLocationCurve() Then
                                    formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length / 2)))
                                Else
                                    formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length)))
                                End If
                            ElseIf acce.ConnectingElements.Count = 1 Then
                                If acce.ConnectingElements(0).IsLocationCurve() Then formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length)))
                            End If
                        Case AccessoriesType.弯头
                            ' 弯头 and 阀门 add half their length, 其它 adds nothing, and every other
                            ' listed type adds its full length.
                            formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length / 2)))
                        Case AccessoriesType.阀门
                            formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length / 2)))
                        Case AccessoriesType.其它
                        Case Else
                            formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length)))
                    End Select
                End If
            Next
        End If
        Return formula
    End Function

    ''' <summary>
    ''' Follows the same rules as the one-argument version, except that 直管 fittings also add half
    ''' their length here. The rule methods call this overload, passing Nothing for paramList.
    ''' </summary>
    Friend Overridable Function RulesOperationLength(item As CalcuRulesModel, paramList As List(Of CalculationParametersModel)) As String
        Dim formula As String = String.Empty
        formula = ReturnsSingleFormula(CtpName, CurrLineLength(), True)
        Dim acce As AccessoriesFamily
        Dim typeList As List(Of IncreaseAndDecreaseEnum) = item.ToIncreaseAndDecreaseStringList(item.ChangeValue, "")

        If Not (typeList IsNot Nothing AndAlso typeList.Count <> 0) OrElse typeList.Contains(CType(0, IncreaseAndDecreaseEnum)) Then Return formula

        If AccessoriesList.Count > 0 Then
            For Each acce In AccessoriesList
                If typeList.Contains(acce.AccessType) Then
                    Select Case acce.AccessType
                        Case AccessoriesType.大小头, AccessoriesType.过渡件
                            If acce.ConnectingElements.Count = 2 Then
                                If acce.ConnectingElements(0).IsLocationCurve() AndAlso acce.ConnectingElements(1).IsLocationCurve() Then
                                    formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length / 2)))
                                Else
                                    formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length)))
                                End If
                            ElseIf acce.ConnectingElements.Count = 1 Then
                                If acce.ConnectingElements(0).IsLocationCurve() Then formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length)))
                            End If
                        ' For example, a 直管 or 弯头 of length 0.3 adds ToMiUnit(0.15).
                        Case AccessoriesType.直管, AccessoriesType.弯头
                            formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length / 2)))
                        Case AccessoriesType.阀门
                            formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length / 2)))
                        Case AccessoriesType.其它
                        Case Else
                            formula = CumsumReturnsFormula(formula, String.Format("", acce.CtpName, ToMiUnit(acce.Length)))
                    End Select
                End If
            Next
        End If
        Return formula
    End Function

    Protected Function Compute(str As String) As Double
        ' DataTable.Compute evaluates the string as an arithmetic expression. A malformed
        ' expression throws, and a result that CDbl cannot convert throws as well.
        Dim table As New DataTable()
        Dim value As Object = table.Compute(str, "")
        table.Dispose()
        Return CDbl(value)
    End Function

#Region " Property "

    ''' <summary>
    ''' 0 until LineLength runs, unless the id-based constructor set it.
    ''' </summary>
    Friend Overrides ReadOnly Property ComputedResult As Double
        Get
            Return _computedResult
        End Get
    End Property

    Friend Overrides ReadOnly Property Unit As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Fetched on first use. A stored value of 0 triggers a fetch on every read, so an element
    ''' whose real length is zero is queried each time.
    ''' </summary>
    Friend Overrides ReadOnly Property Length As Double
        Get
            If _length = 0 Then _length = CurrLineLength()
            Return _length
        End Get
    End Property

#End Region

End Class
