' Computes quantity models for one line-family element, then extends them from a JSON list stored
' under the "序号" property. Base rules are chosen first, either through RulesParameterIncorporeity
' or by filtering the rule and parameter lists on ProfessionalTypes and CtpType. If nothing
' matches, the default formulas are used instead. Each non-empty JSON entry then becomes a
' PXLineFamily that shares the CableQnt length and gets its own property dictionary and sequence
' number. That item's results are appended to the same list.
Imports Autodesk.Revit.DB
Imports AZPropertyOperation
Imports RaldaZa.Az3D.Base
Imports Newtonsoft.Json

Friend Class DLGLineFamily
    Inherits LineBaseFamily

    ''' <summary>
    ''' True only when "序号" exists and is non-empty, which is the same key whose JSON drives the
    ''' per-item expansion in AllCalculatedQuantityRulesParameter1.
    ''' </summary>
    Friend Overrides ReadOnly Property IsOtherCalculatedQuantity() As Boolean
        Get
            Return PropertyDic.ContainsKey("序号") AndAlso Not String.IsNullOrEmpty(PropertyDic("序号"))
        End Get
    End Property

    ''' <summary>
    ''' Both element-based constructors register 过渡件 as the only connection accessory type; the
    ''' id-based constructor below does not call InitAccessTypeConne.
    ''' </summary>
    Sub New(elem As Element, prop As BaseProperty)
        MyBase.New(elem, prop)
        Dim list1 As List(Of AccessoriesType) = New List(Of AccessoriesType)
        list1.Add(AccessoriesType.过渡件)
        InitAccessTypeConne(list1)
    End Sub

    Sub New(elem As Element, prop As BaseProperty, propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
        Dim list1 As List(Of AccessoriesType) = New List(Of AccessoriesType)
        list1.Add(AccessoriesType.过渡件)
        InitAccessTypeConne(list1)
    End Sub



    Friend Sub New(elemId As String, prop As BaseProperty, propertyDic As Dictionary(Of String, String),
                currLength As Double)
        MyBase.New(elemId, prop, propertyDic, currLength)
    End Sub


    ''' <summary>
    ''' Returns the base rule models plus up to two extra results for each cable item listed in the
    ''' "序号" JSON.
    ''' </summary>
    Friend Overrides Function AllCalculatedQuantityRulesParameter1(rList As List(Of CalcuRulesModel), pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)


        Dim singleRealityModels As List(Of SingleRealityModel)
        ' The incorporeity branch receives the unfiltered lists; only the other branch narrows
        ' them to this element's specialty and component name.
        If IsIncorporeity Then
            singleRealityModels = RulesParameterIncorporeity(rList, pList)
        Else

            Dim rModels = rList.Where(
                                               Function(x) x.SpecialtyData.Name = ProfessionalTypes _
                                           AndAlso
                                               x.CptName = CtpType).ToList

            Dim pModels = pList.Where(
                                           Function(x) x.SpecialtyData.Name = ProfessionalTypes _
                                       AndAlso
                                           x.CptName = CtpType).ToList
            singleRealityModels = RulesParameter1(rModels, pModels)

        End If


        ' The defaults are used when no rule matched, so the CableQnt lookup below still has
        ' models to search.
        If singleRealityModels.Count = 0 Then
            singleRealityModels = DefaultCalcuRulesFormula1()
        End If

        Dim countLine As Boolean = True

        Dim propDic = GetPropertyDicByValue("序号")


        Dim str As String
        If Not String.IsNullOrEmpty(propDic) Then

            ' The property value must be a JSON array of ConduitLineItem; a null result skips the
            ' whole expansion.
            Dim typList = JsonConvert.DeserializeObject(Of List(Of RevitExtension.ConduitLineItem))(propDic)

            Dim model = singleRealityModels.FirstOrDefault(Function(x) CType(x, RaldaZa.Az3D.Base.ComponentsParts).ComputeItemName = RaldaZa.Az3D.Base.CalcuItemEnum.CableQnt)
            If typList IsNot Nothing AndAlso model IsNot Nothing Then
                Dim m As RaldaZa.Az3D.Base.ComponentsParts = CType(model, RaldaZa.Az3D.Base.ComponentsParts)

                ' The CableQnt formula is evaluated once, so every item shares one length; for
                ' example, 12.34567 is rounded to 12.346.
                Dim len = Math.Round(ReplaceAndCompute(m.Formula), 3)
                str = String.Empty
                ' Cpml is incremented only after an item is built, so skipped entries leave no
                ' gap: line counts [2, 0, 3] give the numbers 1 and 2.
                Dim Cpml As Integer = 1
                For Each typ In typList

                    If typ.LineCount = 0 Then
                        Continue For
                    End If

                    ' Values copied from PropertyDic ("序号", "弱电强电", "系统类型", "LayingMethod",
                    ' "Waytoreproduce") must be present there, or the dictionary indexer throws.
                    Dim dic As New Dictionary(Of String, String)
                    dic.Add("序号", PropertyDic("序号"))
                    dic.Add("短槽", "1")
                    dic.Add("规格", typ.Name)
                    ' If the item's value is empty or "强电", it inherits the element's own "弱电强电";
                    ' any other item value overrides it.
                    If String.IsNullOrEmpty(typ.WeakStrongElec) OrElse typ.WeakStrongElec = "强电" Then
                        dic.Add("弱电强电", PropertyDic("弱电强电"))
                    Else
                        dic.Add("弱电强电", typ.WeakStrongElec)
                    End If


                    dic.Add("系统类型", PropertyDic("系统类型"))
                    dic.Add("非标准计算", "非标准计算")
                    dic.Add("计算方式", "设定计算公式")

                    dic.Add("DoesCalculation", typ.ClassType)
                    dic.Add("RvtSection", typ.SectionArea.ToString)
                    dic.Add("ConduitQty", typ.LineCount.ToString)

                    '电缆敷设方式
                    dic.Add("LayingMethod", PropertyDic("LayingMethod"))
                    '再现方式
                    dic.Add("Waytoreproduce", PropertyDic("Waytoreproduce"))

                    dic.Add("桥架内径", "")
                    dic.Add("桥架外径", "")
                    ' "穿管内径" carries the host element's integer id rather than a diameter.
                    dic.Add("穿管内径", CurrElement.Id.IntegerValue.ToString)

                    Dim item = New PXLineFamily(CurrElement, PropModel, dic, len, typ, CStr(Cpml))


                    ' Parameters are matched on the item's "弱电强电" as specialty and on the "短槽"
                    ' value "1" as component name.
                    Dim clcPList As List(Of CalculationParametersModel)
                    clcPList = pList.Where(Function(x) x.SpecialtyData.Name = dic("弱电强电") AndAlso
                                       x.CptName = dic("短槽")).ToList
                    ' The suffix is reset on each pass so that one item's accessory capacity text
                    ' does not carry over to the next.
                    str = String.Empty
                    If clcPList.Count > 0 Then

                        Dim cap As Double = item.OtherAccessoriesCalculationParameters(OtherAccessoriesList, clcPList)

                        If cap > 0 Then
                            ' Only a positive capacity adds the suffix, which is converted with
                            ' ToMiUnit.
                            str = String.Format("，另有附属设备容量{0}", ToMiUnit(cap))
                        End If
                    End If


                    ' Each of the two result kinds is appended only when non-null, so one item can
                    ' add zero, one or two models.
                    Dim incItem = item.CalculationIncorporeityResult(str)
                    If incItem IsNot Nothing Then
                        singleRealityModels.Add(incItem)
                    End If

                    incItem = item.CalculationIncorporeityResult_DLT()
                    If incItem IsNot Nothing Then
                        singleRealityModels.Add(incItem)
                    End If

                    Cpml += 1
                Next


            End If
        End If


        Return singleRealityModels
    End Function
End Class
