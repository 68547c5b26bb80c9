' Holds one summary quantity line: a component type, name, property id, quantity and formula, plus
' the physical quantity records collected under it. A parent SumQuantityItem builds it, either
' from a SumConditionMatch or from a component id, and then feeds it records through Add.
' RefreshQuantity then recomputes the quantity and formula from those records. Most component
' types simply sum the record totals. The types in hashSumByUnusual are routed through a shared
' handler table instead, which turns the totals into surface areas or lengths. CompareTo orders
' lines by category, then configured order, then component type, then name.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.AzComponentType
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.Component
Imports RaldaZa.AzBase3D.Document

Namespace AzData
    ''' <summary>
    ''' 表示一条汇总量数据
    ''' </summary>
    Public Class SumQuantityData
        Implements IComparable(Of SumQuantityData)

        ''' <summary>
        ''' Backing list for every accepted record; Add, Clear and CopyFrom are the only members
        ''' that change it.
        ''' </summary>
        Private ReadOnly lisPhysical As New List(Of PhysicalQuantity)
        Private _category As String = ""
        ReadOnly _computeItemName As ComputationalItemType
        ReadOnly _name As String = ""
        Private _quantity As Double
        Private _id As Integer
        Private _formula As String = ""
        ReadOnly _sumByCondition As Boolean
        ReadOnly _sumQuantityItem As SumQuantityItem
        ReadOnly _systemType As AzSystemType = 0
        Private _componentType As AzComponentType = 0
        ''' <summary>
        ''' Read-only view over lisPhysical, so callers see later Add and Clear calls on this object
        ''' without being able to modify the list themselves.
        ''' </summary>
        ReadOnly _physicalItem As ObjectModel.ReadOnlyCollection(Of PhysicalQuantity) = New ObjectModel.ReadOnlyCollection(Of PhysicalQuantity)(lisPhysical)

        ''' <summary>获取或设置分类名称</summary>
        Public Property Category() As String
            Get
                Return _category
            End Get
            Set(value As String)
                ' Trimmed on set; CompareTo treats an empty category as "no category" and sorts it
                ' last.
                _category = value.Trim
            End Set
        End Property

        <ComponentModel.DisplayName("构件类型")>
        <ComponentModel.Browsable(True)>
        <ComponentModel.Description("获取当前汇总量对应的构件类型")>
        Public ReadOnly Property ComponentType() As AzComponentType
            Get
                Return _componentType
            End Get
        End Property

        <ComponentModel.DisplayName("计算项目")>
        <ComponentModel.Description("获取当前数据对象计算项目")>
        Public ReadOnly Property ComputeItemName() As String
            Get
                Return _computeItemName.ToString
            End Get
        End Property

        <ComponentModel.DisplayName("计算式")>
        <ComponentModel.Description("获取或设置当前汇总量的计算式")>
        Public Property Formula() As String
            Get
                ' An empty formula is shown as "/", matching the placeholder that
                ' SumPhysicalQuantity returns for an empty record list.
                If _formula.Length = 0 Then Return "/"
                Return _formula
            End Get
            Set(value As String)
                _formula = value.Trim
            End Set
        End Property

        <ComponentModel.DisplayName("构件名称")>
        <ComponentModel.Description("当前构件汇总量对应的构件名称值")>
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        <ComponentModel.Browsable(False)>
        Public ReadOnly Property ID() As Integer
            Get
                Return _id
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        Public ReadOnly Property PhysicalItem() As ObjectModel.ReadOnlyCollection(Of PhysicalQuantity)
            Get
                Return _physicalItem
            End Get
        End Property

        <ComponentModel.DisplayName("工程量")>
        <ComponentModel.Description("当前数据对象工程量值")>
        Public ReadOnly Property Quantity() As Double
            Get
                Return _quantity
            End Get
        End Property

        <ComponentModel.Browsable(False)>
        Public ReadOnly Property SumQuantityItem() As SumQuantityItem
            Get
                Return _sumQuantityItem
            End Get
        End Property

        <ComponentModel.DisplayName("系统类型")>
        Public ReadOnly Property SystemType() As AzSystemType
            Get
                Return _systemType
            End Get
        End Property

        ReadOnly Property SumByCondition() As Boolean
            Get
                Return _sumByCondition
            End Get
        End Property

        <ComponentModel.Browsable(False)>
        Public Property TagColor As System.Drawing.Color

        Public ReadOnly Property Unit() As String

            Get
                ' 风管 and 风管软接头 are fixed to square metres, which is the unit their refresh
                ' handlers produce. The listed geometric types read the component's own "计量单位"
                ' property. All remaining types use the unit from the component configuration.
                Select Case _componentType
                    Case AzComponentType.风管, AzComponentType.风管软接头 : Return "㎡"
                    Case CType(8, AzComponentType), AzComponentType.面, AzComponentType.点, AzComponentType.线, AzComponentType.体
                        Dim cmp As Component.AzComponent
                        cmp = _sumQuantityItem.KindProjData.GetComponentById(_id)
                        ' Falls back to the configured unit when the id no longer resolves to a
                        ' component in the project data.
                        If cmp Is Nothing Then Return BaseConfig.GetComponentConfig(_componentType).Unit
                        Return _sumQuantityItem.KindProjData.GetComponentById(_id).GetComponentProperty()("计量单位")
                End Select

                Return BaseConfig.GetComponentConfig(_componentType).Unit
            End Get
        End Property

        ''' <summary>
        ''' 获取当前汇总量的实物量总和
        ''' </summary>
        Public Function GetTotalPhysicalQuantity() As Double
            ' Returns 0 for an empty list before it reaches the project's CalcDigit setting.
            If lisPhysical.Count = 0 Then Return 0
            Dim total = lisPhysical.Sum(Function(physicalData As PhysicalQuantity) physicalData.Total)
            ' The total is rounded to the project's calculation digits, the same precision
            ' RefreshSumQuantity uses for the quantity.
            Return Math.Round(total, _sumQuantityItem.KindProjData.SingleProject.CalcDigit)
        End Function

        Public Overrides Function ToString() As String
            ' For a line named "A" with id 12, this gives "A[12]".
            Return Name & "[" & _id.ToString & "]"
        End Function

#Region "内部方法和函数"
        ''' <summary>
        ''' Builds a line for condition-based summing. Every descriptive field is taken from the
        ''' match, and _sumByCondition is set to True.
        ''' </summary>
        Friend Sub New(sumQuantityItem As SumQuantityItem,
                       sumMatch As Document.SumConditionMatch,
                       Optional quantity As Double = 0)
            _componentType = sumMatch.ComponentType
            _name = sumMatch.GetDisplayName()
            ' Falls back to the enum text of the component type when the match supplies no display
            ' name.
            If String.IsNullOrEmpty(_name) Then _name = _componentType.ToString
            _computeItemName = sumMatch.GetComputationalItem
            _id = sumMatch.ID

            _quantity = quantity
            _sumByCondition = True
            _systemType = sumMatch.GetSystemType
            _sumQuantityItem = sumQuantityItem
        End Sub

        ''' <summary>按构件进行汇总而建立的汇总量类</summary> 
        Friend Sub New(ByVal sumQuantityItem As SumQuantityItem, propertyId As Integer, Optional formula As String = "", Optional quantity As Double = 0)
            _id = propertyId
            _formula = formula
            _quantity = quantity
            _sumByCondition = False
            _sumQuantityItem = sumQuantityItem
            Dim cmp = sumQuantityItem.KindProjData.SingleProject.ProjectDocument.GetComponentById(propertyId)
            _systemType = cmp.SystemType
            _componentType = cmp.ComponentType
            _computeItemName = cmp.ComputationalItem
            _name = cmp.GetDisplayName()
        End Sub

        Friend Function Add(physicalQuantityData As PhysicalQuantity) As Boolean
            ' Convert components never take records, and RefreshQuantity skips them the same way.
            If ComponentMethod.IsConvertComponent(ComponentType) Then Return False
            ' A record with a different property id is refused when the project is not summing by
            ' condition, unless the record belongs to a combine component. Records that match the
            ' id, or that arrive during condition summing, are always accepted.
            If (physicalQuantityData.PropertyId <> _id AndAlso _sumQuantityItem.KindProjData.SumConditionManager.IsSumByCondition = False) AndAlso ComponentMethod.IsCombineComponent(physicalQuantityData.ComponentType) = False Then
                ' Lets 风管堵板 records join a 风管 line even though their ids differ;
                ' RefreshAirDuctSumQuantity counts them separately as flcount.
                If physicalQuantityData.ComponentType = AzComponentType.风管堵板 AndAlso _componentType = AzComponentType.风管 Then
                    lisPhysical.Add(physicalQuantityData)
                    Return True
                End If
                Return False
            End If
            lisPhysical.Add(physicalQuantityData)
            Return True
        End Function

        ''' <summary>
        ''' Resets only the quantity and records; the formula is left alone until the next
        ''' RefreshQuantity call.
        ''' </summary>
        Friend Sub Clear()
            _quantity = 0
            lisPhysical.Clear()
        End Sub

        ''' <summary>
        ''' 将另一个出量数据复制到当前数据中
        ''' </summary>
        Friend Function CopyFrom(otherSumQuantity As SumQuantityData) As Boolean
            ' Copying is refused across speciality categories or project documents, so the copied
            ' id still resolves in the same project.
            If otherSumQuantity._sumQuantityItem.KindProjData.SpecialityCategory <> _sumQuantityItem.KindProjData.SpecialityCategory Then Return False
            If Not otherSumQuantity._sumQuantityItem.KindProjData.SingleProject.ProjectDocument.Equals(_sumQuantityItem.KindProjData.SingleProject.ProjectDocument) Then Return False
            ' Clears first so the copy replaces the records rather than appending to them. Name,
            ' category, system type and compute item stay as they were in this line.
            Clear()
            _id = otherSumQuantity._id
            _formula = otherSumQuantity._formula
            _quantity = otherSumQuantity._quantity
            _componentType = otherSumQuantity._componentType
            For Each pd In otherSumQuantity._physicalItem
                lisPhysical.Add(pd)
            Next
            Return True
        End Function

        ''' <summary>
        ''' 获取当前汇总量所有可转构件的转换构件属性编号
        ''' </summary>
        Friend Function GetTransferIds() As Integer()
            ' The number of ids returned depends on the component type. Two-id types need at least
            ' two entries in transIds, and the others need at least one. Any type not listed
            ' yields Nothing.
            Dim transIds = _sumQuantityItem.KindProjData.GetTransferPropertyId(_id)
            If transIds Is Nothing Then Return Nothing
            Select Case _componentType
                Case AzComponentType.配线配管, AzComponentType.金属软管配线
                    Return {transIds(0), transIds(1)}
                Case AzComponentType.普通配线
                    Return {transIds(0)}
                Case AzComponentType.冷媒管
                    Return transIds
                Case AzComponentType.风管堵板 : Return {transIds(0)}
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>刷新当前数据的工程量，请在调用完所有的Add方法后调用</summary>
        Friend Sub RefreshQuantity()
            ' Convert components keep whatever quantity and formula they already have.
            If ComponentMethod.IsConvertComponent(ComponentType) Then Return
            ' Clearing quantity and formula before the empty check means a line with no records
            ' ends with 0 and "/".
            _quantity = 0
            _formula = ""
            If lisPhysical.Count = 0 Then Return
            Dim baseFormula As String = ""

            Dim showSumFormula As OptionsShowSumFormula = _sumQuantityItem.KindProjData.SingleProject.ProjectDocument.OptionsShowSumFormula
            ' The electrical flag is the default. 水暖工程 and 通风空调 override it with their own flag,
            ' and this flag is only used on the generic path of RefreshSumQuantity.
            Dim showPhysicalFlag = showSumFormula.ShowElecPhysicalSumFormula
            If _sumQuantityItem.KindProjData.SpecialityCategory = AzSpecialityCategory.水暖工程 Then
                showPhysicalFlag = showSumFormula.ShowPlumPhysicalSumFormula
            ElseIf _sumQuantityItem.KindProjData.SpecialityCategory = AzSpecialityCategory.通风空调 Then
                showPhysicalFlag = showSumFormula.ShowHvacPhysicalSumFormula
            End If
            RefreshSumQuantity(Me, showSumFormula, showPhysicalFlag)
        End Sub

        ''' <summary>
        ''' Releases unused list capacity once no more records will be added.
        ''' </summary>
        Friend Sub TrimExcess()
            lisPhysical.TrimExcess()
        End Sub

        ''' <summary>
        ''' Overwrites the quantity directly, bypassing RefreshQuantity; a later refresh will
        ''' replace it.
        ''' </summary>
        Friend Sub SetQuantity(quantity As Double)
            _quantity = quantity
        End Sub

        Private Function CIComparable_CompareTo(other As SumQuantityData) As Integer Implements IComparable(Of SumQuantityData).CompareTo
            ' Each flag is True when that side has no category. When the flags match, the
            ' comparison cascades: category text, configured OrderId, component type, then name.
            ' When they differ, the uncategorised side sorts after the other.
            Dim bcategory = _category.Length = 0, ocategory = other._category.Length = 0
            If bcategory = ocategory Then
                Dim cr As Int32
                If Not bcategory Then cr = _category.CompareTo(other._category)
                If cr = 0 Then
                    cr = BaseConfig.GetComponentConfig(_componentType).OrderId.CompareTo(BaseConfig.GetComponentConfig(other._componentType).OrderId)
                    If cr = 0 Then
                        cr = _componentType.CompareTo(other._componentType)
                        If cr = 0 Then cr = Name.CompareTo(other.Name)
                    End If
                End If
                Return cr
            ElseIf bcategory Then
                ' For example, "" versus "A" returns 1, so the line without a category goes last.
                Return 1
            End If
            Return -1

        End Function

        ''' <summary>
        ''' Returns the formula text and the raw total of all records, with equal totals grouped as
        ''' value*count. For totals 2, 2 and 3, dicSum becomes {2:2, 3:1}, qsf becomes "+2*2+3" and
        ''' the result is ("2*2+3", 7).
        ''' </summary>
        Private Function SumPhysicalQuantity() As KeyValuePair(Of String, Double)
            If lisPhysical.Count = 0 Then Return New KeyValuePair(Of String, Double)("/", 0)
            Dim total As Double = 0
            Dim qsf As String = Nothing
            Dim dicSum As New Dictionary(Of Double, Int32)
            For Each phy In lisPhysical
                total += phy.Total
                If dicSum.ContainsKey(phy.Total) Then
                    dicSum(phy.Total) += 1
                Else
                    dicSum.Add(phy.Total, 1)
                End If
            Next
            For Each kv In dicSum
                If kv.Value = 1 Then
                    qsf &= "+" & kv.Key
                Else
                    qsf &= "+" & kv.Key & "*" & kv.Value
                End If
            Next
            ' Substring(1) drops the leading "+". qsf is non-empty here because the empty list
            ' returned earlier.
            Return New KeyValuePair(Of String, Double)(qsf.Substring(1), total)
        End Function

        ''' <summary>
        ''' Maps each component type in hashSumByUnusual to its special refresh routine; it is
        ''' filled once by the shared constructor.
        ''' </summary>
        Private Shared ReadOnly dicRefreshSumQuantity As New Dictionary(Of AzComponentType, RefreshSumQuantityHandler)
        ''' <summary>
        ''' Types in this set skip the generic record sum in RefreshSumQuantity; each of the three
        ''' has a handler registered below.
        ''' </summary>
        Private Shared ReadOnly hashSumByUnusual As New HashSet(Of AzComponentType) From {AzComponentType.配线, AzComponentType.风管, AzComponentType.风管软接头}
        Private Delegate Sub RefreshSumQuantityHandler(sumQuantity As SumQuantityData, optionSum As OptionsShowSumFormula)

        Shared Sub New()
            dicRefreshSumQuantity.Add(AzComponentType.风管, AddressOf RefreshAirDuctSumQuantity)
            dicRefreshSumQuantity.Add(AzComponentType.风管软接头, AddressOf RefreshAirDuctFlexibleConnector)
            dicRefreshSumQuantity.Add(AzComponentType.配线, AddressOf RefreshWiringSumQuantity)

        End Sub
        ''' <summary>
        ''' Generic types take the rounded record sum and, if showPhysicalFormula is set, a "实物量汇总"
        ''' formula with the unit. Special types go to their handler, which reads its own display
        ''' flags from optionSum instead of showPhysicalFormula.
        ''' </summary>
        Private Shared Sub RefreshSumQuantity(sumQuantity As SumQuantityData, optionSum As OptionsShowSumFormula, showPhysicalFormula As Boolean)
            If hashSumByUnusual.Contains(sumQuantity._componentType) = False Then
                Dim qsr = sumQuantity.SumPhysicalQuantity
                sumQuantity._quantity = Math.Round(qsr.Value, sumQuantity.SumQuantityItem.KindProjData.SingleProject.CalcDigit)

                If showPhysicalFormula Then sumQuantity._formula = "实物量汇总：" & qsr.Key & "=" & sumQuantity._quantity.ToString & "(" & sumQuantity.Unit & ")"
            Else
                Dim rsh As RefreshSumQuantityHandler = Nothing
                If dicRefreshSumQuantity.TryGetValue(sumQuantity._componentType, rsh) Then rsh(sumQuantity, optionSum)
            End If
        End Sub
        Private Shared Sub RefreshAirDuctSumQuantity(sumQuantity As SumQuantityData, optionSum As OptionsShowSumFormula)
            ' bccount collects the totals of 风管 records. flcount collects every other record, such
            ' as 风管堵板 records admitted by Add.
            Dim bccount As Double, flcount As Double
            For Each phy In sumQuantity._physicalItem
                If phy.ComponentType = AzComponentType.风管 Then
                    bccount += phy.Total
                Else
                    flcount += phy.Total
                End If
            Next
            Dim ad = CType(sumQuantity._sumQuantityItem.KindProjData.GetComponentById(sumQuantity._id), AirDuct)
            Dim extra = ad.GetCrossSectionPerimeter2
            Dim bc = ad.GetSectionArea2
            ' Quantity is the section perimeter value times bccount plus the section area value
            ' times flcount. For example, with perimeter 2, area 0.5, bccount 10 and flcount 2,
            ' this gives 21.
            sumQuantity._quantity = Math.Round(extra.Value * bccount + bc.Value * flcount, sumQuantity._sumQuantityItem.KindProjData.SingleProject.CalcDigit)
            If optionSum.ShowAirDuctAreaFormula Then
                Dim bcfm As String = ""
                If bccount > 0 Then bcfm = "[" & extra.Key & "*" & bccount.ToString & "【长】]"
                Dim flfm As String = ""
                If flcount > 0 Then flfm = "[" & bc.Key & "*" & flcount.ToString & "【堵板量】]"
                ' Appends on a new line if a formula already exists; after RefreshQuantity the
                ' formula is empty here, so this starts fresh.
                If Not String.IsNullOrEmpty(sumQuantity._formula) Then sumQuantity._formula &= vbCrLf
                ' Trimming "+" removes the joining plus when either part is empty. With only
                ' length records, the result is "[k*10【长】]=...".
                sumQuantity._formula &= "表面积：" & (bcfm & "+" & flfm).Trim(New Char() {"+"c}) & "=" & sumQuantity._quantity & "(㎡)"
            End If
        End Sub
        Private Shared Sub RefreshAirDuctFlexibleConnector(sumQuantity As SumQuantityData, optionSum As OptionsShowSumFormula)
            Dim qsr = sumQuantity.SumPhysicalQuantity
            sumQuantity._quantity = Math.Round(qsr.Value, sumQuantity.SumQuantityItem.KindProjData.SingleProject.CalcDigit)
            If optionSum.ShowHvacPhysicalSumFormula Then sumQuantity._formula = "实物量汇总：" & qsr.Key & "=" & sumQuantity._quantity.ToString & "(个)"
            ' The rounded record sum is used as the connector count, and the quantity is then
            ' replaced by the surface area.
            Dim count = sumQuantity._quantity
            Dim flc = CType(sumQuantity._sumQuantityItem.KindProjData.GetComponentById(sumQuantity._id), AirDuctFlexibleConnector)
            If flc.Diameter > 0 Then
                ' Round section: 3.14 times diameter times length divided by 1000000, times count,
                ' rounded to 3 places rather than CalcDigit. For diameter 500, length 200 and
                ' count 2, this gives 0.628.
                sumQuantity._quantity = Math.Round(3.14 * flc.Diameter * flc.Length / 1000000 * count, 3)
                If optionSum.ShowAirDuctAreaFormula Then sumQuantity._formula &= vbCrLf & String.Format("表面积：3.14*{0}【直径】*{1}【长】*{2}【个数】={3}(㎡)", Math.Round(flc.Diameter / 1000, 3).ToString, Math.Round(flc.Length / 1000, 3).ToString, count.ToString, sumQuantity._quantity.ToString)

            Else
                ' Rectangular section: (width plus height) times 2 times length divided by
                ' 1000000, times count. For width 400, height 300, length 200 and count 1, this
                ' gives 0.28.
                sumQuantity._quantity = Math.Round(CUShort(flc.Width + flc.Height) * 2 * flc.Length / 1000000 * count, 3)
                If optionSum.ShowAirDuctAreaFormula Then sumQuantity._formula &= vbCrLf & String.Format("表面积：({0}【宽】+{1}【高】)*2*{2}【长】*{3}【个数】={4}(㎡)", Math.Round(flc.Width / 1000, 3).ToString,
                                                                Math.Round(flc.Height / 1000, 3).ToString, Math.Round(flc.Length / 1000, 3).ToString, count.ToString, sumQuantity._quantity.ToString)
            End If

        End Sub
        ''' <summary>
        ''' Wiring uses the plain record sum, but its formula visibility always follows the
        ''' electrical flag, whatever the speciality, and the unit text is fixed to metres.
        ''' </summary>
        Private Shared Sub RefreshWiringSumQuantity(sumQuantity As SumQuantityData, optionSum As OptionsShowSumFormula)
            Dim qsr = sumQuantity.SumPhysicalQuantity
            sumQuantity._quantity = Math.Round(qsr.Value, sumQuantity._sumQuantityItem.KindProjData.SingleProject.CalcDigit)
            If optionSum.ShowElecPhysicalSumFormula Then sumQuantity._formula = "实物量汇总：" & qsr.Key & "=" & sumQuantity._quantity.ToString & "(m)"
        End Sub

#End Region

    End Class

End Namespace
