' Models one row of a two-level bill-and-quota quantity tree. A bill entry wraps a summed
' quantity, and its children are quota entries that share that same SumQuantityData. An entry
' counts as a bill whenever it has no bound item or its bound item is a bill. Quantities are
' recomputed from the summed quantity through ConvertQuantityByUnit whenever the bound item or the
' summed data changes, and a bill's unit price is derived from its quota children's totals.
' Matching asks the project kind data for candidate items and records the result through
' CommitBillQuotaMatchData, while the containing BillQuotaQuantityItem hands out the three-digit
' bill serials and keeps its own ordered list that AddQuotaItem and InsertQuotaItem update
' alongside the tree. WriteToXml emits nested BillData and QuotaData elements that ReadFromXml
' reads back, rebuilding items from the saved code, name and unit when an id no longer resolves.
Imports RaldaZa.AzBase3D.Component
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.DataEx
Imports System.ComponentModel
Imports System.Drawing

Namespace AzData
    '''<summary>
    ''' 清单或定额工程量数据类
    ''' </summary>
    Public Class BillQuotaQuantityData
        Inherits NetExtension.DataEx.TreeData
        Implements IProjectDocumentXml

        ''' <summary>
        ''' Three-digit suffix appended to the bill code in ItemCode. It is taken from
        ''' GetNextBillSerialNum each time the bill binding changes, or parsed from the last three
        ''' characters of a saved code.
        ''' </summary>
        Private billSerialNum As Integer

#Region "Private Fields"

        Private _remark As String = ""

        ''' <summary>
        ''' Name override; an empty value means the bound item's own name is shown.
        ''' </summary>
        Private _itemName As String = ""

        ''' <summary>
        ''' Quantity expressed in ItemUnit. Only the public constructor and ConvertQuantityByUnit
        ''' assign it.
        ''' </summary>
        Private _itemQuantity As Double

        ''' <summary>
        ''' 获取或设置当前工程量或定额对应的项目清单或者定额编号和名称的数据。
        ''' </summary>
        Private _billOrQuotaData As BillQuotaBase
        ''' <summary>
        ''' Summed quantity this entry measures. Quota children hold the same instance as their
        ''' bill, and UpdateSumQuantity swaps it on both levels together.
        ''' </summary>
        Private _sumQuanity As SumQuantityData
        ''' <summary>
        ''' Returned by ItemPrice only for quota entries; for a bill the getter derives the price
        ''' from the children instead.
        ''' </summary>
        Private _itemPrice As Double

        ''' <summary>
        ''' Set only while reading XML and shown only by Name; the SumPrice property computes its
        ''' own value.
        ''' </summary>
        Private _sumPrice As Double
        ''' <summary>
        ''' Assigned only in the public constructor, so quota entries built by the private
        ''' constructor keep the empty default.
        ''' </summary>
        Private ReadOnly _itemWorkCharacter As String = ""

        Private ReadOnly _billQuotaQuantityItem As BillQuotaQuantityItem

#End Region

#Region "Public Properties"

        '''<summary>
        ''' 获取或设置当前工程量或定额对应的项目清单数据(“BillItemData”对象实例)或者定额数据(“QuotaItemData”对象实例)。
        ''' </summary>
        Public Overridable Property BillOrQuotaData As BillQuotaBase
            Get
                Return _billOrQuotaData
            End Get
            Set(value As BillQuotaBase)

                ' Rebinding to the same object, or to another item with the same code, is ignored,
                ' so no serial is reallocated and no match data is committed for a no-op change.
                If _billOrQuotaData IsNot Nothing AndAlso value IsNot Nothing Then
                    If _billOrQuotaData.Equals(value) OrElse _billOrQuotaData.ItemCode = value.ItemCode Then Return
                ElseIf _billOrQuotaData Is Nothing AndAlso value Is Nothing Then
                    Return
                End If

                ' IsBillItem is read before the field changes. The kind of the current binding
                ' therefore decides which kind of item is accepted, and an unbound entry counts as
                ' a bill.
                If IsBillItem Then
                    '当前是对应的清单工程量数据，将“_billOrQuotaData”设置为一个清单数据。
                    If value Is Nothing Then
                        ' Unbinding keeps the entry a bill; ItemCode then shows only the serial.
                        _billOrQuotaData = Nothing

                        '重新获取新的“billSerialNum”。
                        billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum("")

                    ElseIf TypeOf value Is BillItemData Then
                        _billOrQuotaData = value

                        '重新获取新的“billSerialNum”。
                        billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum(_billOrQuotaData.ItemCode)
                    Else
                        ' A bill entry accepts only a BillItemData.
                        Throw New Exception(String.Format("""{0}""不是清单数据！", value.ToString))
                    End If
                Else
                    '当前是对应的定额工程量数据，将“_billOrQuotaData”设置为一个定额数据。
                    If value IsNot Nothing Then
                        If TypeOf value Is QuotaItemData Then
                            '检查当前定额工程量数据的父级是是已经存在指定编号的定额工程量数据。

                            Dim quotaQuantity = DirectCast(Parent, BillQuotaQuantityData).GetQuotaQuantity(value.ItemCode)
                            If quotaQuantity Is Nothing Then
                                _billOrQuotaData = value
                            Else
                                Throw New Exception(String.Format("当前清单工程量数据已存在定额""{0}""！", value.ToString))
                            End If
                        Else
                            Throw New Exception(String.Format("""{0}""不是定额数据！", value.ToString))
                        End If
                    End If
                End If

                ' The name override belonged to the old item, so it is cleared and the new item's
                ' name shows.
                _itemName = ""

                '更新工程量与单位。
                ConvertQuantityByUnit()

                ' A bill binding commits only the bill mapping; a quota binding commits the whole
                ' quota list of the parent bill.
                CommitBillQuotaMatchData(IsBillItem, Not IsBillItem)
            End Set
        End Property

        Public ReadOnly Property BillQuotaQuantityItem As BillQuotaQuantityItem
            Get
                Return _billQuotaQuantityItem
            End Get
        End Property
        ''' <summary>
        ''' 指示当前数据对象对应的项目数据是清单项还是定额项。
        ''' </summary>
        <DisplayName("是否清单")>
        <Browsable(False)>
        Public ReadOnly Property IsBillItem As Boolean
            Get
                ' An entry with no bound item is treated as a bill, because quota entries are
                ' created with a quota item already bound.
                Return _billOrQuotaData Is Nothing OrElse _billOrQuotaData.IsBill
            End Get
        End Property

        <Browsable(False)>
        <Description("指示当前数据对象的项目编号是否有效")>
        Public ReadOnly Property IsItemCodeValid As Boolean
            Get
                Return _billOrQuotaData IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' 获取当前数据对象对应的清单或定额编号。（当属性“BillOrQuotaData”得到的对象为非null时，属性“ItemCode”才有效）
        ''' </summary>
        Public ReadOnly Property ItemCode As String
            Get
                ' For example, bill code "010101001" with serial 2 gives "010101001002", and an
                ' unbound bill gives just "002". A quota entry gives its quota code with no
                ' suffix.
                If _billOrQuotaData Is Nothing Then Return billSerialNum.ToString("000")
                If _billOrQuotaData.IsBill Then Return _billOrQuotaData.ItemCode & billSerialNum.ToString("000")
                Return _billOrQuotaData.ItemCode
            End Get
        End Property

        ''' <summary>
        ''' 设置或获取清单或定额对应的项目名称。
        ''' </summary>
        <DisplayName("项目名称")>
        <Browsable(True)>
        Public Property ItemName As String
            Get
                ' An empty override falls back to the bound item's name, or to "" when nothing is
                ' bound.
                If String.IsNullOrEmpty(_itemName) Then
                    If _billOrQuotaData Is Nothing Then Return ""
                    Return _billOrQuotaData.ItemName
                End If

                Return _itemName
            End Get
            Set(value As String)
                value = value.Trim()
                '值影响的是清单的项目名称；
                '1、当值和“_billOrQuotaData.ItemName”相同，则将“_itemName”=""；
                '2、当值和“_billOrQuotaData.ItemName”不同，则才改变“_itemName”的值。
                If _billOrQuotaData IsNot Nothing AndAlso value = _billOrQuotaData.ItemName Then
                    _itemName = ""
                Else
                    _itemName = value
                End If

            End Set
        End Property

        ''' <summary>
        ''' 获取当前工程量或定额数据对象的综合单价。
        ''' </summary>
        <DisplayName("综合单价")>
        <Browsable(True)>
        Public Property ItemPrice As Double
            Get
                ' A bill's price is the sum of its quota children's totals divided by the bill
                ' quantity. For example, children totalling 500 and 300 over a quantity of 10 give
                ' 80. With a zero quantity the Double division yields infinity or NaN rather than
                ' throwing, and the stored _itemPrice is not used for bills.
                If IsBillItem Then
                    Dim sumprice As Double
                    For Each quotaitem As BillQuotaQuantityData In ChildDatas
                        sumprice += quotaitem.SumPrice
                    Next
                    Return sumprice / ItemQuantity
                End If

                Return _itemPrice
            End Get
            Set(value As Double)
                _itemPrice = value
            End Set
        End Property

        ''' <summary>
        ''' 获取当前数据对象对应的项目工程量。
        ''' </summary>
        <DisplayName("工程量")>
        <Browsable(True)>
        Public ReadOnly Property ItemQuantity As Double
            Get
                Return _itemQuantity
            End Get
        End Property

        ''' <summary>
        ''' 获取当前数据对象对应的项目单位。
        ''' </summary>
        <DisplayName("单位")>
        <Browsable(True)>
        Public ReadOnly Property ItemUnit As String
            Get
                ' With nothing bound, the unit comes from the summed quantity, so
                ' ConvertQuantityByUnit then converts between the same unit.
                If _billOrQuotaData Is Nothing Then Return _sumQuanity.Unit

                Return _billOrQuotaData.Unit
            End Get
        End Property
        ''' <summary>
        ''' 获取当前工程量数据对象的工作特征。
        ''' </summary>
        <DisplayName("工作特征")>
        <Description("指示当前汇总量数据对象对应的构件的清单工作特征。")>
        Public ReadOnly Property ItemWorkCharacter As String
            Get
                ' Quota entries report no work character.
                If IsBillItem Then Return _itemWorkCharacter
                Return ""
            End Get
        End Property

        <Browsable(False)>
        Public Overrides Property Name As String
            Get
                ' Shows code：name | quantity and unit|price|total, using the stored _itemPrice and
                ' _sumPrice fields rather than the computed ItemPrice and SumPrice.
                Return String.Format("{0}：{1} | {2}|{3}|{4}", ItemCode, ItemName, CStr(_itemQuantity) & ItemUnit, CStr(_itemPrice), CStr(_sumPrice))
            End Get
            Set(value As String)
                ' Name is derived from the other properties, so setting it is rejected.
                Throw New Exception("""BillQuotaQuantityData""对象实例的""Name""属性不支持修改！")
            End Set
        End Property
        ''' <summary>
        ''' 获取或设置当前分组数据的描述信息。
        ''' </summary>
        <DisplayName("备注")>
        <Browsable(True)>
        Public Property Remark As String
            Get
                Return _remark
            End Get
            Set(value As String)
                value = value.Trim
                ' After trimming, longer remarks are cut to their first 100 characters.
                If value.Length > 100 Then
                    _remark = Mid(value, 1, 100)
                Else
                    _remark = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' 获取当前定额工程量或清单工程量对象的汇总信息数据。
        ''' </summary>
        Public ReadOnly Property SumQuantity As SumQuantityData
            Get
                Return _sumQuanity
            End Get
        End Property

        <DisplayName("合计")>
        <Browsable(True)>
        Public ReadOnly Property SumPrice As Double
            Get
                ' For a bill, the quantity cancels against the division in ItemPrice, so this is
                ' the sum of the children's SumPrice (800 in the example above). For a quota it is
                ' price times quantity, e.g. 40 × 12.5 = 500.
                If IsBillItem Then Return ItemQuantity * ItemPrice
                Return ItemPrice * _itemQuantity
            End Get
        End Property

        ''' <summary>
        ''' Saved as the ARGB integer; the default empty Color is saved as an empty attribute.
        ''' </summary>
        Public Property TagColor As Color


#End Region

#Region "Public Methods"
        Public Overrides Function AddChildData(dataName As String) As NetExtension.DataEx.TreeData
            ' Children must be whole BillQuotaQuantityData instances added through the TreeData
            ' overload below.
            Throw New Exception("""AddChildData(String)""方法对当前类无效，请调用该方法的重载方法""AddChildData(TreeData,Boolean)""！")
        End Function
        ''' <summary>
        ''' Enforces the two-level shape: only a bill entry accepts children, and only quota
        ''' entries. The base call passes recursive False. Duplicate codes are not checked here;
        ''' AddQuotaItem and InsertQuotaItem do that through GetQuotaQuantity.
        ''' </summary>
        Public Overrides Sub AddChildData(childData As NetExtension.DataEx.TreeData, Optional recursive As Boolean = True)
            Dim curData = TryCast(childData, BillQuotaQuantityData)
            If curData Is Nothing Then
                Throw New Exception(String.Format("方法参数""childData""对应的类型无效，""childData""的类型必须为""{0}""！", Me.GetType().ToString()))
            End If

            If IsBillItem Then
                '当前是清单工程量，可添加定额工程量。
                If curData.IsBillItem Then
                    Throw New Exception("当前工程量数据为清单工程量数据，其子级不允许添加新的清单工程量数据！")
                End If

                '添加子级项，这里不需要完善定额的“_childDatas”的值。允许有重复。
                MyBase.AddChildData(curData, False)
            Else
                '当前是定额工程量数据，不能添加子级数据。
                Throw New Exception("当前工程量数据为定额工程量数据，不允许在子级添加工程量数据！")
            End If
        End Sub
        ''' <summary>
        ''' Adds a quota under this bill unless a child with the same code exists, in which case
        ''' that child is returned unchanged. A new entry gets its quantity, a price from
        ''' RefreshQuotaItemPrice, and a place in the container's list right after the previous last
        ''' child (or after this bill when it is the first child). The bill's quota mapping is then
        ''' committed.
        ''' </summary>
        Public Function AddQuotaItem(quotaData As QuotaItemData) As BillQuotaQuantityData
            If quotaData Is Nothing Then Throw New Exception("方法参数""quotaData""不能未null(VB.NET为Nothing)！")
            If IsBillItem = False Then
                Throw New Exception("当前数据类型为定额工程量数据，不允许在定额工程量数据中添加新的定额项数据！")
            End If

            '检查是否已经存在，一个清单下不重复添加。
            Dim quotaQuantity = GetQuotaQuantity(quotaData.ItemCode)
            If quotaQuantity Is Nothing Then
                '添加子级项，这里不需要完善定额的“_childDatas”的值。

                '创建一个新的定额工程量数据对象以映射它。
                quotaQuantity = New BillQuotaQuantityData(_billQuotaQuantityItem, _sumQuanity, quotaData)

                '更新工程量与单位。
                quotaQuantity.ConvertQuantityByUnit()

                '添加新的定额工程量数据到清单的子级列表中。
                AddChildData(quotaQuantity, True)

                ' RefreshQuotaItemPrice scans the children of this bill's parent, so this bill
                ' must already have a parent.
                RefreshQuotaItemPrice(quotaQuantity)

                '将该定额工程量数据移动到所有构件的最后。
                If ChildDatas.Count > 1 Then
                    ' The new child is now last, so index Count - 2 is the child that was last
                    ' before it.
                    _billQuotaQuantityItem.InsertQuantityToItem(DirectCast(ChildDatas(ChildDatas.Count - 2), BillQuotaQuantityData), quotaQuantity, False)
                Else
                    _billQuotaQuantityItem.InsertQuantityToItem(Me, quotaQuantity, False)
                End If

                CommitBillQuotaMatchData(False, True)
            End If

            Return quotaQuantity
        End Function
        Public Overrides Function AddParentData(dataName As String) As NetExtension.DataEx.TreeData
            Throw New Exception("此方法对该类无效。继承自""RaldaZa.NetExtension.DataEx.TreeData""！")
        End Function
        ''' <summary>
        ''' Linear search over the children comparing their bound codes, returning the first match
        ''' or Nothing. Each child's bound item is read directly, so every child needs one.
        ''' </summary>
        Public Function GetQuotaQuantity(quotaItemCode As String) As BillQuotaQuantityData
            '在当前清单工程量的子级列表中查找指定编号的定额工程量。
            For Each itemobj In ChildDatas
                Dim quotaitem = DirectCast(itemobj, BillQuotaQuantityData)
                If quotaitem._billOrQuotaData.ItemCode = quotaItemCode Then
                    Return quotaitem
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Applies the same checks as AddChildData; the new entry is placed before or after oldData
        ''' as isBefore says.
        ''' </summary>
        Public Overrides Sub InsertChildData(newData As NetExtension.DataEx.TreeData, oldData As NetExtension.DataEx.TreeData, isBefore As Boolean, Optional recursive As Boolean = True)
            Dim curData = TryCast(newData, BillQuotaQuantityData)
            If curData Is Nothing Then
                Throw New Exception(String.Format("方法参数""newData""对应的类型无效，""newData""的类型必须为""{0}""！", Me.GetType().ToString()))
            End If

            If IsBillItem Then
                '当前是清单工程量，可添加定额工程量。
                If curData.IsBillItem Then
                    Throw New Exception("当前工程量数据为清单工程量数据，其子级不允许插入新的清单工程量数据！")
                End If

                '插入子级项，这里不需要完善定额的“_childDatas”的值。
                MyBase.InsertChildData(newData, oldData, isBefore, False)
            Else
                '当前是定额工程量数据，不能添加子级数据。
                Throw New Exception("当前工程量数据为定额工程量数据，不允许在子级插入工程量数据！")
            End If
        End Sub
        ''' <summary>
        ''' Like AddQuotaItem, but the new quota entry goes directly before curQuotaQuantity, both
        ''' in the tree and in the container's list. An existing quota with the same code is
        ''' returned instead.
        ''' </summary>
        Public Function InsertQuotaItem(curQuotaQuantity As BillQuotaQuantityData, quotaData As QuotaItemData) As BillQuotaQuantityData
            If quotaData Is Nothing Then Throw New Exception("方法参数""quotaData""不能未null(VB.NET为Nothing)！")
            If IsBillItem = False Then
                Throw New Exception("当前数据类型为定额工程量数据，不允许在定额工程量数据中插入新的定额项数据！")
            End If

            '检查是否已经存在，一个清单下不重复添加。
            Dim quotaQuantity = GetQuotaQuantity(quotaData.ItemCode)
            If quotaQuantity Is Nothing Then
                '创建一个新的定额工程量数据对象以映射它。
                quotaQuantity = New BillQuotaQuantityData(_billQuotaQuantityItem, _sumQuanity, quotaData)

                '更新工程量与单位。
                quotaQuantity.ConvertQuantityByUnit()

                '插入新的定额工程量数据到清单的子级列表中。
                InsertChildData(quotaQuantity, curQuotaQuantity, True, True)

                '自动更新定额工程量对象的“ItemPrice”属性值。
                RefreshQuotaItemPrice(quotaQuantity)

                _billQuotaQuantityItem.InsertQuantityToItem(curQuotaQuantity, quotaQuantity, True)

                CommitBillQuotaMatchData(False, True)
            End If

            Return quotaQuantity
        End Function
        ''' <summary>
        ''' Returns True only when this is a bill and the entry is one of its own children. The
        ''' child is detached with Remove(False), and the remaining quota list is committed.
        ''' </summary>
        Public Function RemoveQuotaItem(quotaItem As BillQuotaQuantityData) As Boolean
            If IsBillItem = False Then Return False
            If ChildDatas.Contains(quotaItem) Then
                quotaItem.Remove(False)
                '删除定额工程量，需要提交定额项的匹配数据。
                CommitBillQuotaMatchData(False, True)

                Return True
            End If

            Return False
        End Function
        Public Overrides Function ToString() As String
            Return Name
        End Function


#End Region

#Region "Friend & Private Methods"
        ''' <summary>
        ''' 使用“RecordQuantityItem”构造函数创建一个工程量数据对象实例
        ''' </summary>
        ''' <param name="quantityItem">包含的“BillQuotaQuantityItem”对象实例。</param>
        ''' <param name="sumQuantity">绑定的汇总量数据对象。</param>
        ''' <param name="matchBillAndQuota">指示是否再工程量数据初始化的时候需要匹配清单和定额。</param>
        ''' <remarks></remarks>
        Friend Sub New(quantityItem As BillQuotaQuantityItem, sumQuantity As SumQuantityData,
                       matchBillAndQuota As Boolean)
            ' Both arguments are required, because the quantity, the work character and the
            ' matching below all read them.
            If quantityItem Is Nothing Then Throw New Exception("构造函数参数""quantityItem""不能为null(VB.NET为Nothing)！")
            If sumQuantity Is Nothing Then Throw New Exception("构造函数参数""sumQuantity""不能为null(VB.NET为Nothing)！")


            '初始化汇总数据相关的数据。
            _sumQuanity = sumQuantity
            '工程量实体数量。
            _itemQuantity = sumQuantity.Quantity

            _billQuotaQuantityItem = quantityItem

            '初始化构件的工作特征相关的数据。
            If sumQuantity.SumByCondition Then
                ' A condition-based sum takes its work character from its sum match. Otherwise the
                ' project document supplies it from the component, and a generated two-line
                ' description is used when that is empty.
                _itemWorkCharacter = _sumQuanity.SumQuantityItem.GetSumMatchById(_sumQuanity.ID).ToString()
            Else
                '使用构件对象的属性作为工作特征。
                _itemWorkCharacter = _billQuotaQuantityItem.KindProjData.SingleProject.ProjectDocument.GetComponentBillWorkCharacter(sumQuantity.ID)
                If String.IsNullOrEmpty(_itemWorkCharacter) Then
                    _itemWorkCharacter = String.Format("1、{0}：{1}", "构件名称", Name) & vbCrLf & String.Format("2、{0}：{1}", "构件类型", sumQuantity.ComponentType.ToString)
                End If
            End If


            ' MatchBillItem runs first so that IsBillItem reflects the matched item before
            ' MatchQuotaItem decides whether to create quota children.
            If matchBillAndQuota Then
                '匹配清单和定额数据。
                MatchBillItem()
                MatchQuotaItem()
            End If
        End Sub

        ''' <summary>
        ''' Chooses a price for quotaItem from prices already used for the same quota code under
        ''' every bill sharing this entry's parent, so it must be called on the bill level. One
        ''' distinct price is copied (40, 40 and 0 give 40). None or several (40 and 45) fall back
        ''' to the project document's price for the code, and a negative result hands the choice to
        ''' the container's RefreshBillPrice.
        ''' </summary>
        Friend Sub RefreshQuotaItemPrice(quotaItem As BillQuotaQuantityData)
            Dim itemslist As New List(Of Double)
            For Each branchQuantity As BillQuotaQuantityData In Parent.ChildDatas
                For Each quotaQuantity As BillQuotaQuantityData In branchQuantity.ChildDatas
                    If quotaQuantity.ItemCode.Equals(quotaItem.ItemCode) Then
                        ' Only distinct prices are collected, and 0 and -1 are skipped, so the new
                        ' entry's own zero price never counts.
                        If itemslist.Contains(quotaQuantity.ItemPrice) = False Then
                            '简单处理，只有价格大于0才加入。
                            If quotaQuantity.ItemPrice = 0 OrElse quotaQuantity.ItemPrice = -1 Then Continue For
                            itemslist.Add(quotaQuantity.ItemPrice)
                        End If
                    End If
                Next
            Next

            If itemslist.Count = 1 Then
                quotaItem.ItemPrice = itemslist(0)
            Else
                '使用匹配的价格来设置该定额工程量的综合单价。
                Dim matchprice = _billQuotaQuantityItem.KindProjData.SingleProject.ProjectDocument.GetQuotaItemPrice(quotaItem.ItemCode)
                If matchprice < 0 Then
                    quotaItem.BillQuotaQuantityItem.RefreshBillPrice(quotaItem)
                Else
                    quotaItem.ItemPrice = matchprice
                End If
            End If
        End Sub

        ''' <summary>
        ''' Restores a bill entry and its quota children from a BillData element. Other elements,
        ''' and calls on quota entries, are ignored.
        ''' </summary>
        Friend Sub ReadFromXml(nodeBillData As Xml.XmlElement) Implements IProjectDocumentXml.ReadFromXml
            If IsBillItem = False OrElse nodeBillData.Name <> "BillData" Then Exit Sub

            Dim curItemCode = nodeBillData.GetAttribute("ItemCode")
            Dim curItemName = nodeBillData.GetAttribute("ItemName")

            Dim curInt As Integer
            ' A BillId that parses is resolved through the BillQuotaManager. The empty BillId
            ' written for unbound bills takes the Else branch below.
            If Integer.TryParse(nodeBillData.GetAttribute("BillId"), curInt) Then
                _billOrQuotaData = _billQuotaQuantityItem.KindProjData.SingleProject.ProjectDocument.BillQuotaManager.GetBillItemById(curInt)
                ' When the id no longer resolves, a BillItemData is rebuilt from the saved
                ' attributes. For "010101001003" the bill code becomes "010101001" and the serial
                ' 3.
                If _billOrQuotaData Is Nothing AndAlso curItemCode.Length > 3 AndAlso curItemName.Length > 0 Then
                    _billOrQuotaData = New BillItemData(curItemCode.Substring(0, curItemCode.Length - 3), curItemName, nodeBillData.GetAttribute("Unit"))
                    ' If the suffix does not parse, TryParse sets billSerialNum to zero.
                    Integer.TryParse(curItemCode.Substring(curItemCode.Length - 3), billSerialNum)
                    '如果两则不相同才记录。
                    If curItemName <> _billOrQuotaData.ItemName Then _itemName = curItemName
                ElseIf _billOrQuotaData IsNot Nothing Then   '此种情况是通过检查清单节点的时候自动建立的，编号段的值没有记录。
                    ' A resolved bill keeps the saved name only as an override, and gets a fresh
                    ' serial instead of the saved suffix.
                    If curItemName <> _billOrQuotaData.ItemName Then _itemName = curItemName
                    billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum(_billOrQuotaData.ItemCode)
                Else
                    ' No bill is bound in this case; only the serial is kept, taken from the saved
                    ' suffix when the code is long enough.
                    If curItemCode.Length > 3 Then
                        Integer.TryParse(curItemCode.Substring(curItemCode.Length - 3), billSerialNum)
                    Else
                        billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum("")
                    End If
                End If
            Else
                ' An unbound bill was saved with the bare serial as ItemCode, e.g. "002". An
                ' unparsable code gets a new serial, and the saved name becomes the override.
                If Integer.TryParse(curItemCode, billSerialNum) = False Then billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum("")
                _itemName = curItemName
            End If

            Dim curDouble As Double

            ' The empty price attribute written for zero fails to parse and leaves the value
            ' untouched.
            If Double.TryParse(nodeBillData.GetAttribute("ItemPrice"), curDouble) Then ItemPrice = curDouble

            If Double.TryParse(nodeBillData.GetAttribute("SumPrice"), curDouble) Then _sumPrice = curDouble

            ' The colour is read back from the ARGB integer that WriteToXml saved.
            If Integer.TryParse(nodeBillData.GetAttribute("TagColor"), curInt) Then TagColor = Color.FromArgb(curInt)

            '读取内部定额数据。
            Dim curquotaid As Integer
            ' Each child element needs a parsable QuotaId. A quota missing from the manager is
            ' rebuilt from its code, name and unit, or skipped when it has no name.
            For Each itemobj As System.Xml.XmlElement In nodeBillData.ChildNodes
                If Integer.TryParse(itemobj.GetAttribute("QuotaId"), curquotaid) = False Then Continue For
                curItemName = itemobj.GetAttribute("ItemName")

                Dim curQuota = _billQuotaQuantityItem.KindProjData.SingleProject.ProjectDocument.BillQuotaManager.GetQuotaItemById(curquotaid)
                If curQuota Is Nothing Then
                    If curItemName.Length > 0 Then
                        curQuota = New QuotaItemData(itemobj.GetAttribute("ItemCode"), curItemName, itemobj.GetAttribute("Unit"))
                    Else
                        Continue For
                    End If
                End If

                Dim curQuotaQuantity = New BillQuotaQuantityData(_billQuotaQuantityItem, _sumQuanity, curQuota)
                ' Same override rule as the bill: only a name that differs from the bound quota's
                ' is kept.
                If curItemName <> curQuotaQuantity._billOrQuotaData.ItemName Then curQuotaQuantity._itemName = curItemName
                If Double.TryParse(itemobj.GetAttribute("ItemPrice"), curDouble) Then curQuotaQuantity.ItemPrice = curDouble

                If Double.TryParse(itemobj.GetAttribute("SumPrice"), curDouble) Then curQuotaQuantity._sumPrice = curDouble

                If Integer.TryParse(itemobj.GetAttribute("TagColor"), curInt) Then curQuotaQuantity.TagColor = Color.FromArgb(curInt)
                ' The private constructor leaves the quantity at zero, so it is computed before
                ' the entry is added.
                curQuotaQuantity.ConvertQuantityByUnit()
                ' AddChildData does not check for duplicate codes, so repeated quota codes in the
                ' file are loaded as they are.
                AddChildData(curQuotaQuantity, True)

            Next
            ' The bill's own quantity is computed last, once its bound bill and unit are known.
            ConvertQuantityByUnit()

        End Sub
        ''' <summary>
        ''' 更新清单数据的编号，仅用于“_billOrQuotaData”为Nothing的情况。
        ''' </summary>
        Friend Sub UpdateSerialNum()
            ' Quota entries carry no serial. A bill gets a new one from the container for its
            ' current code, or for "" when unbound.
            If IsBillItem = False Then Exit Sub

            If _billOrQuotaData Is Nothing Then
                billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum("")
            Else
                billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum(_billOrQuotaData.ItemCode)
            End If
        End Sub

        ''' <summary>
        ''' 更新工程量汇总数据。
        ''' </summary>
        ''' <param name="newSumQuantity">对应的新的汇总数据对象。</param>
        ''' <returns>True：通知到它，通知后的数据已经被匹配；False：通知到它，通知后的它的掩码需要挂到到一个新的工程量汇总数据对象。</returns>
        ''' <remarks></remarks>
        Friend Function UpdateSumQuantity(newSumQuantity As SumQuantityData) As Boolean
            ' Returns True when this bill still belongs to newSumQuantity and has been refreshed,
            ' and False when it must be hung on another summed quantity. Quota entries always
            ' return False.
            If IsBillItem = False Then Return False
            ' Same object: only a missing bill match or missing quota children are filled in, and
            ' quantities are not recomputed.
            If _sumQuanity.Equals(newSumQuantity) Then
                If _billOrQuotaData Is Nothing Then
                    MatchBillItem()
                End If
                If ChildDatas.Count = 0 Then MatchQuotaItem()
                Return True
            ElseIf _sumQuanity.ID = newSumQuantity.ID AndAlso _sumQuanity.SumQuantityItem.Equals(newSumQuantity.SumQuantityItem) Then
                '完全一样，只是汇总数据信息有改变。包括工程量汇总值也可能发生了改变。
                _sumQuanity = newSumQuantity
                ' The same ID in the same sum container means the summary changed in place. The
                ' new object replaces the old one on the bill and on every quota child, and each
                ' quantity is reconverted.
                If _billOrQuotaData Is Nothing Then
                    '没有绑定到任何清单，重新获取一次。
                    MatchBillItem()
                End If
                '更新工程量与单位。
                ConvertQuantityByUnit()

                ' Children are rematched only when there are none; existing quota choices are
                ' kept, and only their quantities follow the new sum.
                If ChildDatas.Count = 0 Then
                    MatchQuotaItem()
                Else
                    '有关定额信息要同步改变。
                    '包括定额代码、工程量等。
                    For Each itemobj As BillQuotaQuantityData In ChildDatas
                        '定额的工程量数字一样。
                        itemobj._sumQuanity = newSumQuantity

                        '更新工程量与单位。
                        itemobj.ConvertQuantityByUnit()
                    Next
                End If

                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Writes a BillData element for a bill, with its quota children nested as QuotaData
        ''' elements, appends it to nodeParent and returns it; a quota entry writes only its own
        ''' QuotaData. Zero prices and the default colour are written as empty attributes, which
        ''' ReadFromXml leaves unparsed.
        ''' </summary>
        Friend Function WriteToXml(nodeParent As Xml.XmlElement) As Xml.XmlElement Implements IProjectDocumentXml.WriteToXml
            Dim curElement As Xml.XmlElement = Nothing
            If IsBillItem Then   '这是当前工程的第一部分工程量。

                curElement = nodeParent.OwnerDocument.CreateElement("BillData")
                ' ReadFromXml does not read PropertyId back.
                curElement.SetAttribute("PropertyId", _sumQuanity.ID.ToString)
                If _billOrQuotaData Is Nothing Then
                    ' An empty BillId makes ReadFromXml treat ItemCode as the bare serial.
                    curElement.SetAttribute("BillId", "")
                Else
                    curElement.SetAttribute("BillId", _billOrQuotaData.ID.ToString)
                End If

                ' ItemCode includes the serial suffix, which ReadFromXml splits off again.
                curElement.SetAttribute("ItemCode", ItemCode)
                curElement.SetAttribute("ItemName", ItemName)
                curElement.SetAttribute("Unit", ItemUnit)
                ' For a bill these are the computed values: the children's totals divided by the
                ' quantity, and their sum.
                If ItemPrice = 0 Then
                    curElement.SetAttribute("ItemPrice", "")
                Else
                    curElement.SetAttribute("ItemPrice", ItemPrice.ToString)
                End If
                If SumPrice = 0 Then
                    curElement.SetAttribute("SumPrice", "")
                Else
                    curElement.SetAttribute("SumPrice", SumPrice.ToString)
                End If

                '标记颜色。
                If TagColor = Nothing Then
                    ' Comparing with Nothing tests for the default empty Color.
                    curElement.SetAttribute("TagColor", "")
                Else
                    curElement.SetAttribute("TagColor", TagColor.ToArgb().ToString())
                End If


                For Each itemobj As BillQuotaQuantityData In ChildDatas
                    itemobj.WriteToXml(curElement)
                Next
                nodeParent.AppendChild(curElement)
            Else   '这是当前工程的第二部分工程量――定额工程量。
                curElement = nodeParent.OwnerDocument.CreateElement("QuotaData")
                ' ReadFromXml skips any child element whose QuotaId does not parse.
                curElement.SetAttribute("QuotaId", _billOrQuotaData.ID.ToString)

                curElement.SetAttribute("ItemCode", ItemCode)
                curElement.SetAttribute("ItemName", ItemName)
                curElement.SetAttribute("Unit", ItemUnit)

                If ItemPrice = 0 Then
                    curElement.SetAttribute("ItemPrice", "")
                Else
                    curElement.SetAttribute("ItemPrice", ItemPrice.ToString)
                End If
                If SumPrice = 0 Then
                    curElement.SetAttribute("SumPrice", "")
                Else
                    curElement.SetAttribute("SumPrice", SumPrice.ToString)
                End If

                '标记颜色。
                If TagColor = Nothing Then
                    curElement.SetAttribute("TagColor", "")
                Else
                    curElement.SetAttribute("TagColor", TagColor.ToArgb().ToString())
                End If

                nodeParent.AppendChild(curElement)
            End If

            Return curElement
        End Function

#End Region

#Region "Private Methods"
        ''' <summary>
        ''' 使用一个定额对象创建一个工程量数据定额工程量对象。用于”AddQuotaItem(QuotaItemData)“方法中。
        ''' </summary>
        ''' <param name="quantityItem">包含的“BillQuotaQuantityItem”对象实例。</param>
        ''' <param name="sumQuantity">绑定的汇总量数据对象。</param>
        ''' <param name="quotaItem">定额数据对象。</param>
        ''' <remarks></remarks>
        Private Sub New(quantityItem As BillQuotaQuantityItem, sumQuantity As SumQuantityData,
                        quotaItem As QuotaItemData)
            ' Builds a quota entry that shares the bill's container and summed quantity. The
            ' quantity stays zero and the work character empty, so each caller runs
            ' ConvertQuantityByUnit right after construction.
            _billQuotaQuantityItem = quantityItem
            _sumQuanity = sumQuantity
            _billOrQuotaData = quotaItem
        End Sub
        ''' <summary>
        ''' Converts the summed quantity into ItemUnit. A blank unit leaves the quantity as it was.
        ''' A numeric unit divides by it, so 2500 with unit "100" gives 25. A summed quantity
        ''' without a unit is copied. Otherwise BaseConfig supplies a factor, and any factor other
        ''' than 1 is applied and rounded to four decimals, e.g. 1234.5 × 0.001 = 1.2345.
        ''' </summary>
        Private Sub ConvertQuantityByUnit()
            '更新工程量与单位。
            If String.IsNullOrWhiteSpace(ItemUnit) Then Exit Sub

            If StringOperate.IsNumeric(ItemUnit) Then
                _itemQuantity = _sumQuanity.Quantity / CDbl(ItemUnit)
            ElseIf String.IsNullOrEmpty(_sumQuanity.Unit) Then
                _itemQuantity = _sumQuanity.Quantity
            Else
                Dim factor = BaseConfig.GetUnitConvertFactor(_sumQuanity.Unit, ItemUnit)
                If factor = 1 Then
                    _itemQuantity = _sumQuanity.Quantity
                Else
                    _itemQuantity = Math.Round(_sumQuanity.Quantity * factor, 4)
                End If
            End If
        End Sub
        '''<summary>
        ''' 数据改变的时候调用该方法，在匹配到新的清单或定额的时候，为了使得后续再次匹配的时候可用，所以将匹配的的结果存储到用户的定额匹配查找表中。
        ''' </summary>
        ''' <param name="commitBill">是否提交当前对象对应的清单项到查找表中。</param>
        ''' <param name="commitQuota">是否提交当前对象的下级所有清单项到查找表中。</param>
        ''' <remarks></remarks>
        Private Sub CommitBillQuotaMatchData(commitBill As Boolean, commitQuota As Boolean)
            ' Records the sum ID to bill mapping in the user's match table, including Nothing
            ' after unbinding.
            If IsBillItem AndAlso commitBill Then
                _billQuotaQuantityItem.KindProjData.UpdateUserBillMatch(_sumQuanity.ID, _billOrQuotaData)
            End If
            If commitQuota Then
                Dim citemarr() As TreeData
                ' A bill commits its own children; a quota entry commits its parent's children.
                ' Either way the list is the bill's full quota set in tree order.
                If IsBillItem Then
                    citemarr = ChildDatas.ToArray
                Else
                    citemarr = DirectCast(Parent, BillQuotaQuantityData).ChildDatas.ToArray
                End If

                Dim alist As New List(Of QuotaItemData)(citemarr.Length)
                For Each itemobj As BillQuotaQuantityData In citemarr
                    alist.Add(itemobj._billOrQuotaData)
                Next

                _billQuotaQuantityItem.KindProjData.UpdateUserQuotaMatch(_sumQuanity.ID, alist)
            End If
        End Sub

        ''' <summary>
        ''' Picks a bill from the project kind data, either by the sum's condition match or by the
        ''' component with the sum's ID. It then allocates the serial for the matched code (or for
        ''' "" when nothing matched), reconverts the quantity and records the bill choice.
        ''' </summary>
        Private Sub MatchBillItem()
            If IsBillItem = False Then Exit Sub

            If _sumQuanity.SumByCondition Then
                Dim curMatch = _sumQuanity.SumQuantityItem.GetSumMatchById(_sumQuanity.ID)
                _billOrQuotaData = _billQuotaQuantityItem.KindProjData.MatchBillItem(curMatch)
            Else
                Dim acom = _billQuotaQuantityItem.KindProjData.GetComponentById(_sumQuanity.ID)
                _billOrQuotaData = _billQuotaQuantityItem.KindProjData.MatchBillItem(acom, _sumQuanity.ID)
            End If

            If _billOrQuotaData Is Nothing Then
                billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum("")
            Else
                billSerialNum = _billQuotaQuantityItem.GetNextBillSerialNum(_billOrQuotaData.ItemCode)
            End If

            '更新工程量与单位。
            ConvertQuantityByUnit()

            '记录该对象对应的清单信息到用户的匹配查找表中，以便下次匹配的时候获取更精确的清单匹配。
            CommitBillQuotaMatchData(True, False)
        End Sub
        ''' <summary>
        ''' Replaces all quota children with freshly matched ones. The old children are removed from
        ''' a copied array, because removal changes ChildDatas while it is being iterated.
        ''' </summary>
        Private Sub MatchQuotaItem()
            If IsBillItem = False Then Exit Sub

            If ChildDatas.Count > 0 Then
                For Each itemobj As BillQuotaQuantityData In ChildDatas.ToArray
                    itemobj.Remove(False)
                Next
            End If

            Dim curSumCondi As SumConditionMatch = Nothing
            Dim curComponent As AzComponent = Nothing

            Dim curQuotaItemArr() As QuotaItemData
            If _sumQuanity.SumByCondition Then
                curSumCondi = _sumQuanity.SumQuantityItem.GetSumMatchById(_sumQuanity.ID)
                curQuotaItemArr = _billQuotaQuantityItem.KindProjData.MatchQuotaItem(curSumCondi)
            Else
                curComponent = _billQuotaQuantityItem.KindProjData.GetComponentById(_sumQuanity.ID)
                curQuotaItemArr = _billQuotaQuantityItem.KindProjData.MatchQuotaItem(curComponent, _sumQuanity.ID)
            End If
            For Each quotaitem As QuotaItemData In curQuotaItemArr
                ' Children share this bill's summed quantity, so UpdateSumQuantity can refresh
                ' them together.
                Dim curData = New BillQuotaQuantityData(_billQuotaQuantityItem, SumQuantity, quotaitem)
                '更新工程量与单位。
                curData.ConvertQuantityByUnit()

                AddChildData(curData, True)

                ' A formatted name is produced only when the quota has a ReplaceFormat and either
                ' a component or a RegexItemName is available. It is formatted from the component
                ' for component sums and from the condition match otherwise, and is stored as an
                ' override only if it differs from the quota's own name.
                If (curComponent IsNot Nothing OrElse quotaitem.RegexItemName IsNot Nothing) AndAlso Not String.IsNullOrEmpty(quotaitem.ReplaceFormat) Then
                    Dim newName As String
                    If curSumCondi Is Nothing Then
                        newName = quotaitem.GetFormatedItemName(curComponent)
                    Else
                        newName = quotaitem.GetFormatedItemName(curSumCondi)
                    End If
                    If newName <> quotaitem.ItemName Then
                        curData._itemName = newName
                    End If
                End If

            Next

            '将匹配的清单-定额映射记录到用户的匹配查找表中。
            CommitBillQuotaMatchData(False, True)
        End Sub
#End Region

    End Class
End Namespace
