' Defines three line-type quantity families on LineBaseFamily that differ in which accessory types
' they register and in how they add extra results. Each element-based constructor fills a list of
' AccessoriesType values and hands it to InitAccessTypeConne, while the constructors taking an id
' string and a length only forward to the base. QJLineFamily and PGLineFamily override
' AllCalculatedQuantityRulesParameter1: they first produce the ordinary results, then parse a JSON
' list of ConduitLineItem stored under the CanZhiXian key. For each item they build a property
' dictionary and a PXLineFamily, whose results are appended to the same list. The extra results
' reuse the rounded length of the MainControl result, so nothing is added unless that result
' exists.
Imports RaldaZa.Az3D.Base
Imports Newtonsoft.Json
Imports RevitExtension

''' <summary>
''' Registers the widest accessory set of the three classes, nine types, and overrides no
''' calculation, so its results come entirely from LineBaseFamily.
''' </summary>
Friend Class GDLineFamily
    Inherits LineBaseFamily

    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
        ' Both element constructors list the same nine types; if one list changes without the
        ' other, the two construction paths register different sets.
        Dim accessType As New List(Of AccessoriesType)
        accessType.Add(AccessoriesType.大小头和三通)
        accessType.Add(AccessoriesType.大小头和四通)
        accessType.Add(AccessoriesType.大小头和阀门)
        accessType.Add(AccessoriesType.大小头和弯头)
        accessType.Add(AccessoriesType.大小头和直管)
        accessType.Add(AccessoriesType.阀门)
        accessType.Add(AccessoriesType.直管)
        accessType.Add(AccessoriesType.大小头)
        accessType.Add(AccessoriesType.管帽)
        '是否考虑配件
        InitAccessTypeConne(accessType)
    End Sub
    ''' <summary>
    ''' Same registration as the two-argument constructor, with the property dictionary also passed
    ''' to the base.
    ''' </summary>
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
        Dim accessType As New List(Of AccessoriesType)
        accessType.Add(AccessoriesType.大小头和三通)
        accessType.Add(AccessoriesType.大小头和四通)
        accessType.Add(AccessoriesType.大小头和阀门)
        accessType.Add(AccessoriesType.大小头和弯头)
        accessType.Add(AccessoriesType.大小头和直管)
        accessType.Add(AccessoriesType.阀门)
        accessType.Add(AccessoriesType.直管)
        accessType.Add(AccessoriesType.大小头)
        accessType.Add(AccessoriesType.管帽)
        '是否考虑配件
        InitAccessTypeConne(accessType)
    End Sub

    ''' <summary>
    ''' Unlike the element constructors, this one registers no accessory types; it forwards an id
    ''' string and a precomputed length to the base.
    ''' </summary>
    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String), currLength As Double)
        MyBase.New(elemId, prop, propertyDic, currLength)
    End Sub
End Class
'配件有桥架附件，其他计算量计算规则跟桥架有区别
Friend Class QJLineFamily
    Inherits LineBaseFamily


    '定义主要计算量的其他计算量 符合是否计算唯一性 包括是否计算 计算量名称  计算方式
    Friend Overrides ReadOnly Property IsOtherCalculatedQuantity As Boolean
        Get
            ' True only when the key exists and its value is non-empty, the same condition the
            ' calculation below checks before parsing that entry.
            Return PropertyDic.ContainsKey(BsJsonParameters.CanZhiXian) AndAlso Not String.IsNullOrEmpty(PropertyDic(BsJsonParameters.CanZhiXian))
        End Get
    End Property

    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
        ' Registers four types, a subset of the GDLineFamily list: the three combined 大小头 types
        ' and 大小头 itself.
        Dim accessType As New List(Of AccessoriesType)
        accessType.Add(AccessoriesType.大小头和三通)
        accessType.Add(AccessoriesType.大小头和四通)
        accessType.Add(AccessoriesType.大小头和弯头)
        accessType.Add(AccessoriesType.大小头)
        '是否考虑配件
        InitAccessTypeConne(accessType)
    End Sub
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
        Dim accessType As New List(Of AccessoriesType)
        accessType.Add(AccessoriesType.大小头和三通)
        accessType.Add(AccessoriesType.大小头和四通)
        accessType.Add(AccessoriesType.大小头和弯头)
        accessType.Add(AccessoriesType.大小头)
        '是否考虑配件
        InitAccessTypeConne(accessType)
    End Sub
    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String), currLength As Double)
        MyBase.New(elemId, prop, propertyDic, currLength)
    End Sub
    ''' <summary>
    ''' 所有的计算量规则-参数
    ''' </summary>
    ''' <returns></returns>
    Friend Overrides Function AllCalculatedQuantityRulesParameter1(rList As List(Of CalcuRulesModel), pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        Dim singleList As List(Of SingleRealityModel)
        ' Incorporeal elements go through RulesParameterIncorporeity with the full lists;
        ' otherwise rules and parameters are narrowed to entries whose SpecialtyData.Name equals
        ' ProfessionalTypes and whose CptName equals CtpType before RulesParameter1 runs.
        If IsIncorporeity Then
            singleList = RulesParameterIncorporeity(rList, pList)
        Else
            Dim calList As List(Of CalcuRulesModel) = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
            Dim parameterList As List(Of CalculationParametersModel) = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
            singleList = RulesParameter1(calList, parameterList)
        End If
        ' When no rule matched, the default formulas are used, so the MainControl lookup below
        ' searches the default results instead of an empty list.
        If singleList.Count = 0 Then
            singleList = DefaultCalcuRulesFormula1()
        End If
        Dim isSingle As Boolean = True
        Dim canZhiXian As String = GetPropertyDicByValue(BsJsonParameters.CanZhiXian)
        If Not String.IsNullOrEmpty(canZhiXian) Then
            ' Json.NET returns Nothing for a JSON null, which the check below skips; malformed
            ' text throws out of this method.
            Dim canDatas As List(Of ConduitLineItem) = JsonConvert.DeserializeObject(Of List(Of ConduitLineItem))(canZhiXian)
            ' Only the first MainControl result is used; its formula supplies the one length
            ' shared by every extra item.
            Dim canSingle As SingleRealityModel = singleList.FirstOrDefault(Function(x) x.ComputeItemName = CalcuItemEnum.MainControl)
            If canDatas IsNot Nothing AndAlso canSingle IsNot Nothing Then
                ' Rounded to three decimals, e.g. a formula evaluating to 12.34567 gives 12.346;
                ' .NET rounds exact midpoints to the even digit by default.
                Dim leghth As Double = Math.Round(ReplaceAndCompute(canSingle.Formula), 3)
                ' index counts only items that produce results: for LineCount values 2, 0, 3 the
                ' first and third items get "1" and "2", because the skip below comes before the
                ' increment.
                Dim index As Integer = 1
                For Each item In canDatas
                    If item.LineCount = 0 Then
                        Continue For
                    End If
                    ' Material, Weak, SystemType, AttachmentType, AccessoryType and
                    ' AccessSpecifications are read from PropertyDic by direct index rather than
                    ' through GetPropertyDicByValue; the other entries are constants or fields of
                    ' the item.
                    Dim otherDic As New Dictionary(Of String, String)
                    '管材-材质
                    otherDic.Add(BsJsonParameters.Material, PropertyDic(BsJsonParameters.Material))
                    '分类
                    otherDic.Add(BsJsonParameters.ClassificationKey, BsJsonParameters.ClassificationValue)
                    '规格型号
                    otherDic.Add(BsJsonParameters.SpecificationsModel, item.Name)
                    ' An item whose WeakStrongElec is empty or the literal 无 inherits the host's
                    ' Weak value; any other value replaces it.
                    If String.IsNullOrEmpty(item.WeakStrongElec) OrElse item.WeakStrongElec = "无" Then
                        '强弱电
                        otherDic.Add(BsJsonParameters.Weak, PropertyDic(BsJsonParameters.Weak))
                    Else
                        '强弱电
                        otherDic.Add(BsJsonParameters.Weak, item.WeakStrongElec)
                    End If
                    '系统类型
                    otherDic.Add(BsJsonParameters.SystemType, PropertyDic(BsJsonParameters.SystemType))
                    '定额
                    otherDic.Add(BsJsonParameters.QuotaKey, BsJsonParameters.QuotaValueDianyuan)
                    '换算值
                    otherDic.Add(BsJsonParameters.ConvertedValueKey, BsJsonParameters.ConvertedValue)
                    '类别类型
                    otherDic.Add(BsJsonParameters.Classification, item.ClassType)
                    '截面积
                    otherDic.Add(BsJsonParameters.CrossSectionArea, item.SectionArea.ToString())
                    '根数
                    otherDic.Add(BsJsonParameters.NumberRoots, item.LineCount.ToString())
                    '配件类型
                    otherDic.Add(BsJsonParameters.AttachmentType, PropertyDic(BsJsonParameters.AttachmentType))
                    '配件驻点
                    otherDic.Add(BsJsonParameters.AccessoryType, PropertyDic(BsJsonParameters.AccessoryType))
                    '配件规格
                    otherDic.Add(BsJsonParameters.AccessSpecifications, PropertyDic(BsJsonParameters.AccessSpecifications))
                    '单位
                    otherDic.Add(BsJsonParameters.UnitStructure, BsJsonParameters.UnitCapitalM)
                    '价格
                    otherDic.Add(BsJsonParameters.Price, BsJsonParameters.PriceValue)
                    '其他计算量所属的桥架  区分同一个桥架的不同规格材料
                    otherDic.Add(BsJsonParameters.OtherCalculatedQuantity, CurrElement.Id.IntegerValue.ToString())
                    ' PXLineFamily receives the host element, the new dictionary, the shared
                    ' length, the item and its index string; each of its two results is appended
                    ' only when it is not Nothing.
                    Dim pqFamily As New PXLineFamily(CurrElement, PropModel, otherDic, leghth, item, CStr(index))
                    ' An empty accessory-parameter string is passed here, whereas PGLineFamily may
                    ' pass a formatted one.
                    Dim result As SingleRealityModel = pqFamily.CalculationIncorporeityResult(String.Empty)
                    If result IsNot Nothing Then
                        singleList.Add(result)
                    End If
                    '定额换算
                    result = pqFamily.CalculationIncorporeityResult_DLT()
                    If result IsNot Nothing Then
                        singleList.Add(result)
                    End If
                    index += 1
                Next
            End If
        End If

        ' The ordinary results come first, then, for each counted item in order, its
        ' CalculationIncorporeityResult followed by its CalculationIncorporeityResult_DLT when
        ' present.
        Return singleList
    End Function


End Class

''' <summary>
''' Registers only the 过渡件 type; compared with QJLineFamily, it folds an accessory parameter into
''' each extra result and uses UnitCapitalEnd instead of UnitCapitalM as the unit.
''' </summary>
Friend Class PGLineFamily
    Inherits LineBaseFamily

    Friend Overrides ReadOnly Property IsOtherCalculatedQuantity As Boolean
        Get
            Return PropertyDic.ContainsKey(BsJsonParameters.CanZhiXian) AndAlso Not String.IsNullOrEmpty(PropertyDic(BsJsonParameters.CanZhiXian))
        End Get
    End Property

    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty)
        MyBase.New(elem, prop)
        Dim accessType As New List(Of AccessoriesType)
        accessType.Add(AccessoriesType.过渡件)
        '桥架附件和过渡件
        InitAccessTypeConne(accessType)
    End Sub
    Public Sub New(elem As Autodesk.Revit.DB.Element, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String))
        MyBase.New(elem, prop, propertyDic)
        Dim accessType As New List(Of AccessoriesType)
        accessType.Add(AccessoriesType.过渡件)
        '桥架附件和过渡件
        InitAccessTypeConne(accessType)
    End Sub
    Friend Sub New(elemId As String, prop As AZPropertyOperation.BaseProperty, propertyDic As Dictionary(Of String, String), currLength As Double)
        MyBase.New(elemId, prop, propertyDic, currLength)
    End Sub

    ''' <summary>
    ''' 所有的计算量规则-参数
    ''' </summary>
    ''' <returns></returns>
    Friend Overrides Function AllCalculatedQuantityRulesParameter1(rList As List(Of CalcuRulesModel), pList As List(Of CalculationParametersModel)) As List(Of SingleRealityModel)
        Dim singleList As List(Of SingleRealityModel)
        If IsIncorporeity Then
            singleList = RulesParameterIncorporeity(rList, pList)
        Else
            Dim calList As List(Of CalcuRulesModel) = rList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
            Dim parameterList As List(Of CalculationParametersModel) = pList.Where(Function(x) x.SpecialtyData.Name = ProfessionalTypes AndAlso x.CptName = CtpType).ToList()
            singleList = RulesParameter1(calList, parameterList)
        End If
        If singleList.Count = 0 Then
            singleList = DefaultCalcuRulesFormula1()
        End If
        Dim isSingle As Boolean = True
        Dim canZhiXian As String = GetPropertyDicByValue(BsJsonParameters.CanZhiXian)
        If Not String.IsNullOrEmpty(canZhiXian) Then
            Dim canDatas As List(Of ConduitLineItem) = JsonConvert.DeserializeObject(Of List(Of ConduitLineItem))(canZhiXian)
            '获取主线其他计算量面线的长度
            Dim canSingle As SingleRealityModel = singleList.FirstOrDefault(Function(x) x.ComputeItemName = CalcuItemEnum.MainControl)
            If canDatas IsNot Nothing AndAlso canSingle IsNot Nothing Then
                ' Same length as in QJLineFamily: the first MainControl formula, rounded to three
                ' decimals and shared by all items.
                Dim leghth As Double = Math.Round(ReplaceAndCompute(canSingle.Formula), 3)
                Dim otherAccessoriesCalculationParameters As String = String.Empty
                Dim index As Integer = 1
                For Each item In canDatas
                    If item.LineCount = 0 Then
                        Continue For
                    End If
                    Dim otherDic As New Dictionary(Of String, String)
                    '管材-材质
                    otherDic.Add(BsJsonParameters.Material, PropertyDic(BsJsonParameters.Material))
                    '分类
                    otherDic.Add(BsJsonParameters.ClassificationKey, BsJsonParameters.ClassificationValue)
                    '规格型号
                    otherDic.Add(BsJsonParameters.SpecificationsModel, item.Name)
                    If String.IsNullOrEmpty(item.WeakStrongElec) OrElse item.WeakStrongElec = "无" Then
                        '强弱电
                        otherDic.Add(BsJsonParameters.Weak, PropertyDic(BsJsonParameters.Weak))
                    Else
                        '强弱电
                        otherDic.Add(BsJsonParameters.Weak, item.WeakStrongElec)
                    End If
                    '系统类型
                    otherDic.Add(BsJsonParameters.SystemType, PropertyDic(BsJsonParameters.SystemType))
                    '定额
                    otherDic.Add(BsJsonParameters.QuotaKey, BsJsonParameters.QuotaValueDianyuan)
                    '换算值
                    otherDic.Add(BsJsonParameters.ConvertedValueKey, BsJsonParameters.ConvertedValue)
                    '类别类型
                    otherDic.Add(BsJsonParameters.Classification, item.ClassType)
                    '截面积
                    otherDic.Add(BsJsonParameters.CrossSectionArea, item.SectionArea.ToString())
                    '根数
                    otherDic.Add(BsJsonParameters.NumberRoots, item.LineCount.ToString())
                    '配件类型
                    otherDic.Add(BsJsonParameters.AttachmentType, PropertyDic(BsJsonParameters.AttachmentType))
                    '配件驻点
                    otherDic.Add(BsJsonParameters.AccessoryType, PropertyDic(BsJsonParameters.AccessoryType))
                    '配件规格
                    otherDic.Add(BsJsonParameters.AccessSpecifications, PropertyDic(BsJsonParameters.AccessSpecifications))
                    '单位
                    otherDic.Add(BsJsonParameters.UnitStructure, BsJsonParameters.UnitCapitalEnd)
                    '价格
                    otherDic.Add(BsJsonParameters.Price, BsJsonParameters.PriceValue)
                    '其他计算量所属的桥架  区分同一个桥架的不同规格材料
                    otherDic.Add(BsJsonParameters.OtherCalculatedQuantity, CurrElement.Id.IntegerValue.ToString())
                    Dim pqFamily As New PXLineFamily(CurrElement, PropModel, otherDic, leghth, item, CStr(index))
                    ' Filters the full pList, not the host-filtered parameterList, using the
                    ' item's Weak value as specialty name and the ClassificationValue constant as
                    ' component name, so each item's WeakStrongElec decides which parameters
                    ' apply.
                    Dim comPrameterlist As List(Of CalculationParametersModel) = pList.Where(Function(x) x.SpecialtyData.Name = otherDic(BsJsonParameters.Weak) AndAlso x.CptName = otherDic(BsJsonParameters.ClassificationKey)).ToList()
                    ' Reset for every item so that a string computed for one item never carries
                    ' over to the next.
                    otherAccessoriesCalculationParameters = String.Empty
                    If comPrameterlist.Count > 0 Then
                        ' The accessory amount is formatted into YuanJianMianTianZhuang, after
                        ' ToMiUnit conversion, only when it is positive; zero or a negative amount
                        ' leaves the string empty.
                        Dim miUnitCount As Double = pqFamily.OtherAccessoriesCalculationParameters(OtherAccessoriesList, comPrameterlist)
                        If miUnitCount > 0 Then
                            otherAccessoriesCalculationParameters = String.Format(BsJsonParameters.YuanJianMianTianZhuang, ToMiUnit(miUnitCount))
                        End If
                    End If
                    ' The accessory string, possibly empty, goes only to the standard result; the
                    ' _DLT call below takes no such argument.
                    Dim result As SingleRealityModel = pqFamily.CalculationIncorporeityResult(otherAccessoriesCalculationParameters)
                    If result IsNot Nothing Then
                        singleList.Add(result)
                    End If
                    '定额换算
                    result = pqFamily.CalculationIncorporeityResult_DLT()
                    If result IsNot Nothing Then
                        singleList.Add(result)
                    End If
                    index += 1
                Next
            End If
        End If

        Return singleList
    End Function
End Class
