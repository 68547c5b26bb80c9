' Represents one bill or quota quantity entry in a two-level tree, tied to a summed
' physical-quantity record (SumQuantityData) and to the owning BillQuotaQuantityItem. That owning
' item supplies serial numbers and the KindProjData store that records user matches. Assigning
' BillOrQuotaData, or running MatchBillItem, follows the same path: check the value against
' IsBillItem, take a serial number, convert the summed quantity into the item's unit, then push
' the match to KindProjData. Bill entries may hold only quota children, and quota entries hold
' none. WriteToXml saves a bill entry together with its quota children.
Imports System.Drawing
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzBase3D.Component
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D

Namespace AzData
    Public Class BillQuotaQuantityCustomData
        Inherits BillQuotaQuantityData
        ''' <summary>
        ''' Set from GetNextBillSerialNum every time the bill match changes, keyed by the bill's
        ''' ItemCode, or by "" when no bill is matched.
        ''' </summary>
        Private billSerialNum As Integer
        Private _remark As String = ""
        Private _itemName As String = ""
        ''' <summary>
        ''' Quantity expressed in this item's unit, derived from _sumQuanity by
        ''' ConvertQuantityByUnit; it is used for Name and for the quota branch of SumPrice.
        ''' </summary>
        Private _itemQuantity As Double
        ''' <summary>
        ''' Holds a BillItemData when IsBillItem is true and a QuotaItemData otherwise; only the
        ''' BillOrQuotaData setter and MatchBillItem write it.
        ''' </summary>
        Private _billOrQuotaData As BillQuotaBase
        '实物量汇总数据
        Private _sumQuanity As SumQuantityData
        Private _itemPrice As Double
        Private _sumPrice As Double
        Private _cvalculationRulesDescription As String = ""
        Private _unitPrice As Double
        Private _isBillQuotaData As Boolean

        Private _specialityType As AzSpecialityType = AzSpecialityType.未定义
        Private _systemType As AzSystemType = AzSystemType.未定义
        Private ReadOnly _componentType As AzComponentType = AzComponentType.未定义
        Private ReadOnly _itemWorkCharacter As String = ""
        ''' <summary>
        ''' Owning item that hands out bill serial numbers and exposes KindProjData, where matches
        ''' are committed.
        ''' </summary>
        Private ReadOnly _billQuotaQuantityItem As BillQuotaQuantityItem

        ''' <summary>
        ''' The constructor does not match anything, so BillOrQuotaData is Nothing until it is
        ''' assigned or MatchBillItem runs.
        ''' </summary>
        Public Sub New(ByVal quantityItem As BillQuotaQuantityItem,
                       ByVal sumQuantity As SumQuantityData,
                       ByVal matchBillAndQuota As Boolean)
            MyBase.New(quantityItem, sumQuantity, matchBillAndQuota)
            _billQuotaQuantityItem = quantityItem
            _sumQuanity = sumQuantity
        End Sub
        ''' <summary>
        ''' 定额数据
        ''' </summary>
        ''' <returns></returns>
        Public Shadows Property BillOrQuotaData As BillQuotaBase
            Get
                Return _billOrQuotaData
            End Get
            Set(value As BillQuotaBase)
                ' A value with the same ItemCode counts as unchanged. For example, replacing bill
                ' "A" with another instance coded "A" returns here without taking a serial number
                ' or committing.
                If _billOrQuotaData IsNot Nothing AndAlso value IsNot Nothing AndAlso
                    (_billOrQuotaData.Equals(value) OrElse _billOrQuotaData.ItemCode = value.ItemCode) Then
                    Return
                ElseIf _billOrQuotaData Is Nothing AndAlso value Is Nothing Then
                    Return
                End If
                ' For a bill entry, Nothing clears the match and takes the serial for an empty
                ' code; any type other than BillItemData is rejected.
                If IsBillItem Then
                    If value Is Nothing Then
                        _billOrQuotaData = Nothing
                        billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum("")
                    ElseIf TypeOf value Is BillItemData Then
                        _billOrQuotaData = value
                        billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum(_billOrQuotaData.ItemCode)
                    Else
                        Throw New Exception(String.Format("""{0}""不是清单数据！", value.ToString))
                    End If
                Else
                    If value IsNot Nothing Then
                        If TypeOf value Is QuotaItemData Then
                            ' Parent must be a BillQuotaQuantityData, because DirectCast throws
                            ' otherwise; the lookup stops two quota children of one bill from
                            ' sharing a code.
                            Dim bqq As BillQuotaQuantityData = DirectCast(Parent, BillQuotaQuantityData).GetQuotaQuantity(value.ItemCode)
                            If bqq Is Nothing Then
                                _billOrQuotaData = value
                            Else
                                Throw New Exception(String.Format("当前清单工程量数据已存在定额""{0}""！", value.ToString))
                            End If
                        Else
                            Throw New Exception(String.Format("""{0}""不是定额数据！", value.ToString))
                        End If
                    End If
                End If
                ' Runs after every real change: the quantity is recomputed against ItemUnit before
                ' the match is committed, so KindProjData sees the final state.
                _itemName = ""
                ConvertQuantityByUnit()
                ' Passing IsBillItem and its negation commits exactly one kind of match: the bill
                ' match for bill entries, or the full quota list for quota entries.
                CommitBillQuotaMatchData(IsBillItem, Not IsBillItem)
            End Set
        End Property
        ''' <summary>
        ''' 计算规则
        ''' </summary>
        ''' <returns></returns>
        <ComponentModel.DisplayName("计算规则")>
        <ComponentModel.Browsable(True)>
        <ComponentModel.Description("指示当前数据对象的项目编号是否有效")>
        Public Property CalculationRulesDescription As String
            Get
                Return _cvalculationRulesDescription
            End Get
            Set(value As String)
                _cvalculationRulesDescription = value
            End Set
        End Property
        ''' <summary>
        ''' 含税综合单价
        ''' </summary>
        ''' <returns></returns>
        <ComponentModel.DisplayName("含税综合单价=直接费+综合取费+税金")>
        <ComponentModel.Browsable(True)>
        <ComponentModel.Description("含税综合单价=直接费+综合取费+税金")>
        Public Property UnitPrice As String
            Get
                ' Stored as a Double but exposed as text; CDbl in the setter throws on non-numeric
                ' input.
                Return CStr(_unitPrice)
            End Get
            Set(value As String)
                _unitPrice = CDbl(value)
            End Set
        End Property
        ''' <summary>
        ''' 专业类型
        ''' </summary>
        ''' <returns></returns>
        <ComponentModel.DisplayName("专业类型")>
        <ComponentModel.Description("当前项目专业类型")>
        <ComponentModel.Browsable(False)>
        Public Property SpecialityType() As AzComponentType
            Get
                Return _specialityType
            End Get
            Set(ByVal value As AzComponentType)
                If value = _specialityType Then
                    Return
                End If
                ' CByte throws OverflowException for values above 255, so the value must fit in a
                ' byte to be converted to AzSpecialityType.
                _specialityType = CType(CByte(value), AzSpecialityType)
            End Set
        End Property
        ''' <summary>
        ''' 系统类型
        ''' </summary>
        ''' <returns></returns>
        <ComponentModel.DisplayName("系统类型")>
        <ComponentModel.Description("当前项目系统类型")>
        <ComponentModel.Browsable(False)>
        Public Property SystemType() As AzComponentType
            Get
                Return CType(_systemType, AzComponentType)
            End Get
            Set(ByVal value As AzComponentType)
                ' The specialty is always derived from the system, so setting SystemType
                ' overwrites whatever SpecialityType held before.
                Dim sp = ComponentMethod.GetSpecialityTypeBySystem(CType(CByte(value), AzSystemType))
                If sp <> _specialityType Then
                    _specialityType = sp
                End If
                _systemType = CType(CByte(value), AzSystemType)
            End Set
        End Property
        ''' <summary>
        ''' 构件类型
        ''' </summary>
        ''' <returns></returns>
        <ComponentModel.DisplayName("构件类型")>
        <ComponentModel.Description("获取当前实物量数据对象对应的构件类型")>
        <ComponentModel.Browsable(False)>
        Public ReadOnly Property ComponentType As AzComponentType
            Get
                Return _componentType
            End Get
        End Property
        ''' <summary>
        ''' 清单工程量数据对象
        ''' </summary>
        ''' <returns></returns>
        <ComponentModel.DisplayName("是否为清单定额")>
        <ComponentModel.Browsable(False)>
        Public ReadOnly Property IsBillQuotaData As Boolean
            Get
                Return _isBillQuotaData
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        Public Overrides Property Name As String
            Get
                ' With code "X1", name "Pipe", quantity 12.5, unit "m", price 3 and sum 37.5, the
                ' result is "X1：Pipe | 12.5m|3|37.5".
                Return String.Format("{0}：{1} | {2}|{3}",
                                   ItemCode, ItemName, _itemQuantity & ItemUnit, ItemPrice & "|" & SumPrice)
            End Get
            Set(value As String)
                ' The override must have a setter, and any assignment is refused by throwing.
                Throw New Exception("""BillQuotaQuantityData""对象实例的""Name""属性不支持修改！")
            End Set
        End Property
        ''' <summary>
        ''' 实物量汇总数据
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property SumQuantity() As SumQuantityData
            Get
                Return _sumQuanity
            End Get
        End Property
        <ComponentModel.DisplayName("合计")>
        <ComponentModel.Browsable(True)>
        Public ReadOnly Property SumPrice As Double
            Get
                ' Bill entries multiply the base ItemQuantity, while quota entries use the locally
                ' converted _itemQuantity; for example, 12.5 × 3 gives 37.5.
                If IsBillItem Then
                    Return ItemQuantity * ItemPrice
                Else
                    Return ItemPrice * _itemQuantity
                End If
            End Get
        End Property
        Public Property TagColor As Color

        ''' <summary>
        ''' Children can only be attached as existing data objects, never created from a name.
        ''' </summary>
        Public Overloads Overrides Function AddChildData(dataName As String) As TreeData
            Throw New Exception("""AddChildData(String)""方法对当前类无效，请调用该方法的重载方法""AddChildData(TreeData,Boolean)""！")
        End Function
        ''' <summary>
        ''' Enforces the two-level tree: the child must be a BillQuotaQuantityData, a bill accepts
        ''' only quota children, and a quota accepts nothing. The child is always added with
        ''' recursive set to False.
        ''' </summary>
        Public Overloads Overrides Sub AddChildData(childData As TreeData, Optional recursive As Boolean = True)
            Dim bwd = TryCast(childData, BillQuotaQuantityData)
            If bwd Is Nothing Then
                Throw New Exception(String.Format("方法参数""childData""对应的类型无效，""childData""的类型必须为""{0}""！", Me.GetType.ToString))
            End If
            If IsBillItem Then
                If bwd.IsBillItem Then
                    Throw New Exception("当前工程量数据为清单工程量数据，其子级不允许添加新的清单工程量数据！")
                Else
                    MyBase.AddChildData(bwd, False)
                End If
            Else
                Throw New Exception("当前工程量数据为定额工程量数据，不允许在子级添加工程量数据！")
            End If
        End Sub
        ''' <summary>
        ''' Entries never create a parent; a quota's parent must already be a bill entry.
        ''' </summary>
        Public Overrides Function AddParentData(dataName As String) As TreeData
            Throw New Exception("此方法对该类无效。继承自""RaldaZa.NetExtension.DataEx.TreeData""！")
        End Function
        ''' <summary>
        ''' Applies the same type and level rules as AddChildData, so insertion cannot bypass the
        ''' two-level structure.
        ''' </summary>
        Public Overrides Sub InsertChildData(newData As TreeData, oldData As TreeData, isBefore As Boolean, Optional recursive As Boolean = True)
            Dim bwd As BillQuotaQuantityData = TryCast(newData, BillQuotaQuantityData)
            If bwd Is Nothing Then
                Throw New Exception(String.Format("方法参数""newData""对应的类型无效，""newData""的类型必须为""{0}""！", Me.GetType.ToString))
            End If
            If IsBillItem Then
                If bwd.IsBillItem Then
                    Throw New Exception("当前工程量数据为清单工程量数据，其子级不允许插入新的清单工程量数据！")
                Else
                    MyBase.InsertChildData(newData, oldData, isBefore, False)
                End If
            Else
                Throw New Exception("当前工程量数据为定额工程量数据，不允许在子级插入工程量数据！")
            End If
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
        'xml文件写入
        Friend Function WriteToXml(ByVal nodeParent As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim nodeCurrent As System.Xml.XmlElement = Nothing
            If IsBillItem Then
                nodeCurrent = nodeParent.OwnerDocument.CreateElement("BillData")
                nodeCurrent.SetAttribute("PropertyId", _sumQuanity.ID.ToString)

                If _billOrQuotaData Is Nothing Then
                    nodeCurrent.SetAttribute("BillId", "")
                Else
                    nodeCurrent.SetAttribute("BillId", _billOrQuotaData.ID.ToString)
                End If
                nodeCurrent.SetAttribute("ItemCode", ItemCode)
                nodeCurrent.SetAttribute("ItemName", ItemName)
                nodeCurrent.SetAttribute("Unit", ItemUnit)
                ' A zero price or sum is written as an empty attribute rather than "0".
                If ItemPrice = 0 Then
                    nodeCurrent.SetAttribute("ItemPrice", "")
                Else
                    nodeCurrent.SetAttribute("ItemPrice", ItemPrice.ToString)
                End If
                If SumPrice = 0 Then
                    nodeCurrent.SetAttribute("SumPrice", "")
                Else
                    nodeCurrent.SetAttribute("SumPrice", SumPrice.ToString)
                End If
                ' Comparing with Nothing tests against the default Color, so an unset tag is
                ' written as "".
                If TagColor = Nothing Then
                    nodeCurrent.SetAttribute("TagColor", "")
                Else
                    nodeCurrent.SetAttribute("TagColor", TagColor.ToArgb.ToString)
                End If
                ' Children are enumerated as BillQuotaQuantityData, so each is written by that
                ' type's WriteToXml into this bill element before the element is attached to
                ' nodeParent.
                For Each subData As BillQuotaQuantityData In ChildDatas
                    subData.WriteToXml(nodeCurrent)
                Next
                nodeParent.AppendChild(nodeCurrent)
            Else
                nodeCurrent = nodeParent.OwnerDocument.CreateElement("QuotaData")
                nodeCurrent.SetAttribute("QuotaId", _billOrQuotaData.ID.ToString)

                nodeCurrent.SetAttribute("ItemCode", ItemCode)
                nodeCurrent.SetAttribute("ItemName", ItemName)

                nodeCurrent.SetAttribute("Unit", ItemUnit)
                If ItemPrice = 0 Then
                    nodeCurrent.SetAttribute("ItemPrice", "")
                Else
                    nodeCurrent.SetAttribute("ItemPrice", ItemPrice.ToString)
                End If
                If SumPrice = 0 Then
                    nodeCurrent.SetAttribute("SumPrice", "")
                Else
                    nodeCurrent.SetAttribute("SumPrice", SumPrice.ToString)
                End If
                If TagColor = Nothing Then
                    nodeCurrent.SetAttribute("TagColor", "")
                Else
                    nodeCurrent.SetAttribute("TagColor", TagColor.ToArgb.ToString)
                End If
                nodeParent.AppendChild(nodeCurrent)
            End If
            Return nodeCurrent
        End Function
        ''' <summary>
        ''' A blank unit returns early and leaves the previous quantity unchanged.
        ''' </summary>
        Private Sub ConvertQuantityByUnit()
            If String.IsNullOrWhiteSpace(ItemUnit) Then
                Return
            End If
            ' A numeric unit means "per N": with a unit of "100", a summed quantity of 250 becomes
            ' 2.5.
            If StringOperate.IsNumeric(ItemUnit) Then
                _itemQuantity = _sumQuanity.Quantity / CDbl(ItemUnit)
            ElseIf String.IsNullOrEmpty(_sumQuanity.Unit) Then
                _itemQuantity = _sumQuanity.Quantity
            Else
                ' Otherwise a conversion factor between the two units is applied. A factor of 1
                ' copies the value exactly, and any other factor rounds to four decimals; for
                ' example, 1234.5 × 0.001 gives 1.2345.
                Dim d = BaseConfig.GetUnitConvertFactor(_sumQuanity.Unit, ItemUnit)
                If d = 1 Then
                    _itemQuantity = _sumQuanity.Quantity
                Else
                    _itemQuantity = Math.Round(_sumQuanity.Quantity * d, 4)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Writes the user's choice to KindProjData under the summed quantity ID. The bill match
        ''' may be Nothing, and DirectCast lets Nothing pass.
        ''' </summary>
        Private Sub CommitBillQuotaMatchData(ByVal commitBill As Boolean, ByVal commitQuota As Boolean)
            If IsBillItem AndAlso commitBill Then
                _billQuotaQuantityItem.KindProjData.UpdateUserBillMatch(_sumQuanity.ID, DirectCast(_billOrQuotaData, BillItemData))
            End If
            If commitQuota Then
                Dim Qdatas() As TreeData
                ' The quota list always covers every quota under the bill: a bill uses its own
                ' children, while a quota uses its parent's children, which include itself.
                If IsBillItem Then
                    Qdatas = ChildDatas.ToArray
                Else
                    Qdatas = CType(Parent, BillQuotaQuantityData).ChildDatas.ToArray
                End If
                Dim qmatch As New List(Of QuotaItemData)(Qdatas.Length)
                For Each qd As BillQuotaQuantityData In Qdatas
                    ' Custom children are read through their shadowed BillOrQuotaData; other
                    ' children use the base property. Either way the list keeps one entry per
                    ' child, possibly Nothing, in tree order.
                    Dim cd = TryCast(qd, BillQuotaQuantityCustomData)
                    If cd IsNot Nothing Then
                        qmatch.Add(DirectCast(cd.BillOrQuotaData, QuotaItemData))
                    Else
                        qmatch.Add(DirectCast(qd.BillOrQuotaData, QuotaItemData))
                    End If
                Next
                _billQuotaQuantityItem.KindProjData.UpdateUserQuotaMatch(_sumQuanity.ID, qmatch)
            End If
        End Sub
        ''' <summary>
        ''' Automatic bill matching runs only for bill entries. It uses the summed condition match
        ''' when the quantity is summed by condition, and the component with that ID otherwise.
        ''' </summary>
        Private Sub MatchBillItem()
            If Not IsBillItem Then
                Return
            End If
            If _sumQuanity.SumByCondition Then
                Dim smc = _sumQuanity.SumQuantityItem.GetSumMatchById(_sumQuanity.ID)
                _billOrQuotaData = _billQuotaQuantityItem.KindProjData.MatchBillItem(smc)
            Else
                Dim ac = _billQuotaQuantityItem.KindProjData.GetComponentById(_sumQuanity.ID)
                _billOrQuotaData = _billQuotaQuantityItem.KindProjData.MatchBillItem(ac, _sumQuanity.ID)
            End If
            ' Follows the same sequence as the setter, taking a serial, converting the quantity,
            ' then committing, but it commits the bill match only.
            If _billOrQuotaData Is Nothing Then
                billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum("")
            Else
                billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum(_billOrQuotaData.ItemCode)
            End If
            ConvertQuantityByUnit()
            CommitBillQuotaMatchData(True, False)
        End Sub
    End Class
End Namespace
