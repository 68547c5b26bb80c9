' Electric-engineering quantity record that extends the base physical quantity with wiring data: a
' wire specification, a wire count, a graphic reserve and a manual reserve expression, a factor,
' and the resulting wiring quantity. The constructors and UpdataComponentProperty read these
' values from the project component named by PropertyId. Edits to the specification or count go
' back to that component (or to the parent's component for a child wire) and are cached only when
' the update succeeds. A pipe or wiring component with a second wire gets a child record for it,
' and reserve changes on the parent are pushed to such children. Edits that change the amount end
' in ReCalculate, and state persists through both an XElement path and an XmlElement path.
Option Strict On
Option Explicit On
Imports System.Xml
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.DataEx
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Component
Imports RaldaZa.AzBase3D.BaseData

Namespace AzData

    ''' <summary>
    ''' 表示电力工程量对象
    ''' </summary>
    Public Class ElectricPhysicalQuantity : Inherits PhysicalQuantity


        ''' <summary>
        ''' For 普通配线 the name comes live from the linked component instead of the stored value. The
        ''' component is fetched by PropertyId and cast to GeneralWiring, so a tray-laid wire reads
        ''' "桥架配线" and any other lay type reads "普通配线". Other types return the base name. The setter
        ''' only forwards to the base, so for 普通配线 the getter ignores what was set.
        ''' </summary>
        <ComponentModel.DisplayName("构件名称")>
        <ComponentModel.Description("指示实物量数据对应的构件名称文本值。")>
        Public Overrides Property Name() As String
            Get
                If Me.ComponentType = AzComponentType.普通配线 Then
                    Dim component = Me.QuantityItem.KindProject.GetComponentById(Me.PropertyId)
                    If CType(component, GeneralWiring).LayType = WiringLayType.桥架 Then
                        Return "桥架配线"
                    Else
                        Return "普通配线"
                    End If
                Else
                    Return MyBase.Name
                End If
            End Get
            Set
                MyBase.Name = Value
            End Set
        End Property

        ''' <summary>
        ''' Cached wire specification, kept uppercase by the setter and refreshed from the component
        ''' by the constructors and UpdataComponentProperty. An empty value makes ReCalculate skip
        ''' the wiring quantity.
        ''' </summary>
        Private _wiringModel As String = ""
        ''' <summary>
        ''' The setter uppercases the input (for example "bv-2.5" becomes "BV-2.5") and returns
        ''' early when nothing changes. The new value is written to the component first and cached
        ''' only after UpdataComponentProperty succeeds, so a rejected write leaves the cache as it
        ''' was. When the parent is component data, the parent's component is edited instead of this
        ''' record's own, which is how a child wire changes its parent's second wire.
        ''' </summary>
        <ComponentModel.DisplayName("线规格")>
        <ComponentModel.Description("获取配线规格名称文本值")>
        Public Property WiringModel() As String
            Get
                Return Me._wiringModel
            End Get
            Set
                Value = Value.ToUpper()
                If Value = Me._wiringModel Then
                    Return
                End If
                Dim componentData As AzComponent = Nothing

                If Me.Parent IsNot Nothing AndAlso TypeOf Me.Parent Is PhysicalQuantity AndAlso (CType(Me.Parent, PhysicalQuantity)).IsComponentData Then
                    componentData = Me.QuantityItem.KindProject.SingleProject.ProjectDocument.GetComponent((CType(Me.Parent, PhysicalQuantity)).PropertyId)
                Else
                    componentData = Me.QuantityItem.KindProject.SingleProject.ProjectDocument.GetComponent(Me.PropertyId)
                End If
                ' A 配线 record under a pipe or wiring component edits the second wire
                ' (WiringModel2); any other record edits the first. Each write is read back, and
                ' if the component did not take the value the setter ends with nothing cached.
                Select Case componentData.ComponentType
                    Case AzComponentType.配线配管, AzComponentType.普通配线, AzComponentType.金属软管配线
                        Dim wiring As GeneralWiring = CType(componentData, GeneralWiring)
                        If Me.ComponentType = AzComponentType.配线 Then
                            wiring.WiringModel2 = Value
                            If wiring.WiringModel2 <> Value Then
                                Return
                            End If
                            '子配线
                        Else
                            wiring.WiringModel1 = Value
                            If wiring.WiringModel1 <> Value Then
                                Return
                            End If
                        End If

                    Case AzComponentType.配线
                        ' A standalone wire component stores its specification as its Name, which
                        ' matches UpdataComponentProperty reading it back from Name.
                        componentData.Name = Value
                        If componentData.Name <> Value Then
                            Return
                        End If
                    ' Component types without a wire throw here, leaving both the component and
                    ' the cached value unchanged.
                    Case Else
                        Throw New Exception("当前实物量数据对应的构件类型不包含""配线""不支持配线规格修改！")
                End Select
                If Me.UpdataComponentProperty(componentData, False) Then
                    Me._wiringModel = Value
                End If

            End Set
        End Property

        ''' <summary>
        ''' Cached wire count. The constructors set 1 for a standalone wire and 0 for types without
        ''' wiring, and ReCalculate uses it as a multiplier of the length.
        ''' </summary>
        Private _wiringCount As Byte = 0
        ''' <summary>
        ''' Follows the same write-then-cache flow as WiringModel, but a successful update also
        ''' recalculates, because the count is a factor of the wiring quantity. The type is Byte, so
        ''' the range check only has to reject 0; a value above 255 cannot reach the setter.
        ''' </summary>
        <ComponentModel.DisplayName("线根数")>
        <ComponentModel.Description("获取当前配线根数值，该值必须取自1～255")>
        Public Property WiringCount() As Byte
            Get
                Return Me._wiringCount
            End Get
            Set
                ' An unchanged count returns before any component lookup, so re-entering the same
                ' value is not checked against the component type.
                If Me._wiringCount = Value Then Return
                Dim componentData As AzComponent = Nothing

                If Me.Parent IsNot Nothing AndAlso TypeOf Me.Parent Is PhysicalQuantity AndAlso (CType(Me.Parent, PhysicalQuantity)).IsComponentData Then
                    componentData = Me.QuantityItem.KindProject.SingleProject.ProjectDocument.GetComponent((CType(Me.Parent, PhysicalQuantity)).PropertyId)
                Else
                    componentData = Me.QuantityItem.KindProject.SingleProject.ProjectDocument.GetComponent(Me.PropertyId)
                End If
                ' Unlike WiringModel, 金属软管配线 is not accepted here and goes to the exception below.
                If componentData.ComponentType = AzComponentType.配线配管 OrElse componentData.ComponentType = AzComponentType.普通配线 Then
                    Dim g = CType(componentData, GeneralWiring)
                    If Value < 1 Then
                        Throw New Exception("配线根数必须为大于0的整数值！")
                    End If
                    If Me.ComponentType = AzComponentType.配线 Then
                        g.WiringCount2 = Value
                        If g.WiringCount2 <> Value Then
                            Return
                        End If
                    Else
                        g.WiringCount1 = Value
                        If g.WiringCount1 <> Value Then
                            Return
                        End If
                    End If
                Else
                    Throw New Exception("当前实物量数据对应的构件类型不支持配线根数修改！")
                End If
                If Me.UpdataComponentProperty(componentData, False) Then
                    Me._wiringCount = Value
                    Me.ReCalculate()
                End If

            End Set
        End Property

        ''' <summary>
        ''' Reserve expression that comes from the drawing. Only SetWiringGraphicReserve, CopyFrom
        ''' and the XML constructor set it, and its evaluated value is added to the manual reserve
        ''' in reserveValue.
        ''' </summary>
        Private _reserveGraphic As String = ""
        <ComponentModel.DisplayName("预留(自动)")>
        <ComponentModel.Description("获取配线的图形预留表达式。")>
        Public ReadOnly Property ReserveGraphic() As String
            Get
                Return Me._reserveGraphic
            End Get
        End Property

        ''' <summary>
        ''' Manual reserve expression text. reserveValue below holds the evaluated total of the
        ''' graphic and manual reserves; ReCalculate adds it to the subtotal before multiplying.
        ''' </summary>
        Private _reserveUser As String = ""
        Private reserveValue As Double = 0
        ''' <summary>
        ''' A blank input clears the manual reserve. Otherwise the trimmed expression is accepted
        ''' only for wire-carrying types, and only if CalcSimpleStrValue3 accepts it, giving
        ''' reserveValue1. The graphic expression is then evaluated on its own and the two are
        ''' summed: if the manual part evaluates to 1.3 and the graphic part to 0.5, reserveValue
        ''' becomes 1.8. Clearing leaves reserveValue1 at 0, so the total falls back to the graphic
        ''' reserve alone.
        ''' </summary>
        <ComponentModel.DisplayName("预留(手工)")>
        <ComponentModel.Description("获取或设置当前配线的手工预留值，该值必须为大于等于0的数值")>
        Public Property ReserveUser() As String
            Get
                Return Me._reserveUser
            End Get
            Set
                Dim reserveValue1 As Double = 0
                If String.IsNullOrWhiteSpace(Value) Then
                    Me._reserveUser = ""
                Else
                    Value = Value.Trim()
                    Select Case Me.ComponentType
                        Case AzComponentType.配线, AzComponentType.普通配线, AzComponentType.配线配管
                            If StringOperate.CalcSimpleStrValue3(Value, reserveValue1) Then
                                Me._reserveUser = Value
                            Else
                                Throw New Exception("预留计算式输入有误！")
                            End If
                        Case Else
                            Throw New Exception("构件类型不包含""配线""的不支持输入预留！")
                    End Select
                End If
                ' Evaluated on every set, including a clear, so after any set reserveValue
                ' includes the current graphic reserve.
                Dim reserveValue2 As Double = StringOperate.CalcSimpleStrValue3(Me._reserveGraphic)

                Me.reserveValue = reserveValue1 + reserveValue2
                Me.ReCalculate()
            End Set
        End Property

        ''' <summary>
        ''' Raw factor as entered or loaded. It defaults to 1, which the getter treats as unset so
        ''' the system slack factor can apply, and which ExistCustomerData treats as no user data.
        ''' </summary>
        Private _factor As Double = 1
        ''' <summary>
        ''' For component data whose own factor is still 1, the getter returns the system's slack
        ''' factor. That needs the system to use slack, the slack factor to be nonzero and the type
        ''' to need a factor. For example, with UseSlack on and SlackFactor 1.05, a factor component
        ''' left at the default reports 1.05, while one set to 1.2 reports 1.2. Non-component data
        ''' reports the raw value.
        ''' </summary>
        <ComponentModel.DisplayName("系数")>
        <ComponentModel.Description("获取或设置配线系数值")>
        Public Property Factor() As Double
            Get
                If Not Me.IsComponentData Then
                    Return Me._factor
                End If

                ' The cast expects the System of any component data to be an
                ' ElectricProjectSystem; any other system type raises InvalidCastException here.
                With CType(Me.System, ElectricProjectSystem)
                    If Me._factor <> 1 OrElse Not .UseSlack OrElse .SlackFactor = 0 Then
                        Return Me._factor
                    End If
                    If ComponentMethod.IsNeedFactorComponent(Me.ComponentType) Then
                        If .UseSlack Then
                            Return .SlackFactor
                        Else
                            Return 1
                        End If
                    Else
                        Return 1
                    End If
                End With
            End Get
            Set
                ' Negative values are dropped without notice, while types that need no factor
                ' throw. Accepted values are rounded to five decimals before recalculating, so
                ' 1.234567 becomes 1.23457.
                If ComponentMethod.IsNeedFactorComponent(Me.ComponentType) = True Then
                    If Value < 0 Then
                        Return
                    End If
                    Me._factor = Math.Round(Value, 5)
                    Me.ReCalculate()
                Else
                    Throw New Exception("构件类型不为""配线""的不支持输入系数！")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Computed wiring quantity. Only ReCalculate, Clear, CopyFrom and the XML constructor
        ''' write it, and for a record without a wire specification ReCalculate leaves it at its
        ''' last value.
        ''' </summary>
        Private _wiringQuantity As Double = 0
        <ComponentModel.DisplayName("配线")>
        <ComponentModel.Description("获取当前配线工程量")>
        Public ReadOnly Property WiringQuantity() As Double
            Get
                Return Me._wiringQuantity
            End Get
        End Property

        ''' <summary>
        ''' Orders first by the base comparison, then by specification text, then by wire count. Two
        ''' records that tie in the base order with counts 2 and 4 therefore sort 2 before 4. The
        ''' cast expects other to be an ElectricPhysicalQuantity whenever the base comparison ties.
        ''' </summary>
        Public Overrides Function CompareTo(ByVal other As TreeData) As Integer
            Dim res As Integer = MyBase.CompareTo(other)
            If res = 0 Then
                Dim aa As ElectricPhysicalQuantity = CType(other, ElectricPhysicalQuantity)
                res = Me._wiringModel.CompareTo(aa._wiringModel)
                If res = 0 Then
                    res = Me._wiringCount.CompareTo(aa._wiringCount)
                End If
            End If
            Return res
        End Function

        ''' <summary>
        ''' Pipe-carrying types show the pipe's display name instead of the wire. A 普通配线 component
        ''' flagged SuperElevation gets "(超高)" appended to its name, and other types defer to the
        ''' base.
        ''' </summary>
        Public Overrides Function GetDisplayName() As String
            Select Case Me.ComponentType
                Case AzComponentType.配线
                    Return Me.Name
                Case AzComponentType.配线配管
                    Dim wiringPipe As WiringPipe = CType(Me.QuantityItem.KindProject.GetComponentById(Me.PropertyId), WiringPipe)
                    Return wiringPipe.Pipe.GetDisplayName()
                Case AzComponentType.金属软管配线
                    Dim wiringPipe As MetalPipeWiring = CType(Me.QuantityItem.KindProject.GetComponentById(Me.PropertyId), MetalPipeWiring)
                    Return wiringPipe.Pipe.GetDisplayName()

                Case AzComponentType.普通配线
                    Dim aa As GeneralWiring = CType(Me.QuantityItem.KindProject.GetComponentById(Me.PropertyId), GeneralWiring)
                    If aa.SuperElevation Then
                        Return $"{Me.Name}(超高)"
                    End If
                    Return Me.Name
            End Select
            Return MyBase.GetDisplayName()
        End Function

        ''' <summary>
        ''' Returns an empty string when no specification is cached. Otherwise a tray-laid component
        ''' of wire type (电线) gets "(CT)" appended, so "BV-2.5" becomes "BV-2.5(CT)". Other types
        ''' and lay types return the specification unchanged.
        ''' </summary>
        Public Function GetWiringDisplayText() As String
            If Me._wiringModel.Length = 0 Then Return ""
            Dim componentData As AzComponent = Me.QuantityItem.KindProject.GetComponentById(Me.PropertyId)
            Select Case componentData.ComponentType
                Case AzComponentType.普通配线
                    Dim wiring As GeneralWiring = CType(componentData, GeneralWiring)
                    If wiring.LayType = WiringLayType.桥架 AndAlso wiring.WiringType = WiringType.电线 Then
                        Return $"{Me._wiringModel}(CT)"
                    End If
                Case AzComponentType.配线
                    Dim wiring As Wiring = CType(componentData, Wiring)
                    If wiring.LayType = WiringLayType.桥架 AndAlso wiring.Type = WiringType.电线 Then
                        Return $"{Me._wiringModel}(CT)"
                    End If
            End Select
            Return Me._wiringModel
        End Function

        ''' <summary>
        ''' The base deserialization runs first and a failure returns False. This override reads
        ''' only the reserves and the factor, not the wire specification or count.
        ''' </summary>
        Public Overrides Function DeserializeFromXmlNode(ByVal xmlNode As XElement) As Boolean
            If Not MyBase.DeserializeFromXmlNode(xmlNode) Then
                Return False
            End If
            ' The condition holds for 配线, 普通配线 and 配线配管. The graphic reserve read from the node is
            ' folded into the manual expression instead of kept apart. With ReserveGraphic "0.5",
            ' a Reserve of "" gives "0.5", "-0.2" gives "0.5-0.2" and "1" gives "0.5+1". Trimming
            ' '+' covers an empty graphic part, so "1" stays "1" instead of "+1".
            If Not (Me.ComponentType <> AzComponentType.配线 AndAlso Me.ComponentType <> AzComponentType.普通配线) OrElse Me.ComponentType = AzComponentType.配线配管 Then
                Dim reserveGraphic As String = xmlNode.Attribute("ReserveGraphic").Value.Trim
                Me._reserveUser = xmlNode.Attribute("Reserve").Value.Trim
                If String.IsNullOrEmpty(Me._reserveUser) Then
                    Me._reserveUser = reserveGraphic
                ElseIf Me._reserveUser.StartsWith("-") Then
                    Me._reserveUser = $"{reserveGraphic}{Me._reserveUser}".Trim("+"c)
                Else
                    Me._reserveUser = $"{reserveGraphic}+{Me._reserveUser}".Trim("+"c)
                End If
                Me.reserveValue = StringOperate.CalcSimpleStrValue1(Me._reserveUser)
            End If
            If ComponentMethod.IsNeedFactorComponent(Me.ComponentType) = True Then
                ' The factor is read before ReCalculate because the recalculation multiplies by
                ' Factor, which is derived from this field.
                Double.TryParse(xmlNode.Attribute("Factor").Value, Me._factor)
                Me.ReCalculate()
            End If
            Return True
        End Function

        ''' <summary>
        ''' Reports user data when the base does, when a manual reserve exists, or when the raw
        ''' factor is not the default 1. The graphic reserve and the wiring fields do not count.
        ''' </summary>
        Public Overrides Function ExistCustomerData() As Boolean
            If MyBase.ExistCustomerData() = True Then Return True
            If Me._reserveUser.Length > 0 Then Return True
            If Me._factor = 1 Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Adds the wiring attributes to the base element. Factor is written from the raw field, so
        ''' a slack factor returned by the Factor getter is not persisted. The wiring quantity is
        ''' saved as computed.
        ''' </summary>
        Public Overrides Function SerializeToXmlNode() As XElement
            Dim element As XElement = MyBase.SerializeToXmlNode()
            element.SetAttributeValue("WiringModel", Me.WiringModel)
            element.SetAttributeValue("WiringCount", Me.WiringCount)
            element.SetAttributeValue("Reserve", Me._reserveUser)
            element.SetAttributeValue("ReserveGraphic", Me._reserveGraphic)
            element.SetAttributeValue("Factor", Me._factor)
            element.SetAttributeValue("WiringQuantity", Me.WiringQuantity)
            Return element
        End Function

        ''' <summary>
        ''' 设置图形预留表达式
        ''' </summary>
        Public Function SetWiringGraphicReserve(reserveFormula As String) As Boolean
            ' Only 配线配管 and 普通配线 accept a graphic reserve; other types return False with nothing
            ' changed. An unchanged trimmed formula returns True at once.
            If Me.ComponentType <> AzComponentType.配线配管 AndAlso Me.ComponentType <> AzComponentType.普通配线 Then
                Return False
            End If
            reserveFormula = reserveFormula.Trim
            If reserveFormula = Me._reserveGraphic Then
                Return True
            End If
            ' When the new formula is empty, the reserve value is just the manual reserve
            ' evaluated. Otherwise it starts at 0 and the combined check on the next line supplies
            ' it.
            Dim reserveValue1 As Double = If(String.IsNullOrEmpty(reserveFormula), StringOperate.CalcSimpleStrValue3(Me._reserveUser), 0.0)
            ' The graphic and manual expressions are joined with '+' and validated together,
            ' trimming a trailing '+' when the manual part is empty. So "0.5" with manual "1" is
            ' checked as "0.5+1", and "0.5" alone as "0.5". A rejected combination returns False
            ' and changes no field.
            If String.IsNullOrEmpty(reserveFormula) OrElse StringOperate.CalcSimpleStrValue5($"{reserveFormula}+{Me._reserveUser}".TrimEnd("+"c), reserveValue1) Then
                Me._reserveGraphic = reserveFormula
                Me.reserveValue = reserveValue1
                Me.ReCalculate()
                ' Every 配线 child gets the same graphic formula combined with its own manual
                ' reserve, so a second wire's reserve follows its parent's. The For Each casts
                ' each child to ElectricPhysicalQuantity. A child whose combination fails keeps
                ' its old graphic reserve, and the parent still returns True.
                If Me.ChildDatas.Count > 0 Then
                    For Each item As ElectricPhysicalQuantity In Me.ChildDatas
                        If item.ComponentType = AzComponentType.配线 Then
                            Dim userValue As String = $"{reserveFormula}+{item._reserveUser}".TrimEnd("+"c)
                            reserveValue1 = 0
                            If String.IsNullOrEmpty(userValue) OrElse StringOperate.CalcSimpleStrValue5($"{reserveFormula}+{item._reserveUser}".TrimEnd("+"c), reserveValue1) Then
                                item._reserveGraphic = reserveFormula
                                item.reserveValue = reserveValue1
                                item.ReCalculate()
                            End If

                        End If
                    Next
                End If
                Return True
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' 根据构件数据更新工程量数据各属性值
        ''' </summary>
        Public Overrides Function UpdataComponentProperty(componentData As AzComponent, Optional isCommonSet As Boolean = False) As Boolean
            ' The base update must succeed before the cached wiring fields are refreshed.
            ' WiringModel and WiringCount use this return value to decide whether to cache their
            ' new value.
            If Not MyBase.UpdataComponentProperty(componentData, isCommonSet) Then
                Return False
            End If

            Select Case Me.ComponentType
                Case AzComponentType.配线配管
                    Dim wiringPipe As WiringPipe = CType(Me.QuantityItem.KindProject.GetComponentById(Me.PropertyId), WiringPipe)
                    Me._wiringModel = wiringPipe.WiringModel1
                    Me._wiringCount = wiringPipe.WiringCount1
                    ' The single child counts as the second wire only when the component has a
                    ' second wire and exactly one child exists. That child gets the component's
                    ' second-wire specification and count and is then refreshed.
                    If wiringPipe.Wiring2 IsNot Nothing AndAlso Me.ChildDatas.Count = 1 Then
                        Dim wiring As ElectricPhysicalQuantity = CType(Me.ChildDatas(0), ElectricPhysicalQuantity)
                        If wiring.ComponentType = AzComponentType.配线 Then
                            wiring._wiringModel = wiringPipe.WiringModel2
                            wiring._wiringCount = wiringPipe.WiringCount2
                            wiring.RefreshData()
                        End If
                    End If
                Case AzComponentType.普通配线
                    Dim generalWiring As GeneralWiring = CType(Me.QuantityItem.KindProject.GetComponentById(Me.PropertyId), GeneralWiring)
                    Me._wiringModel = generalWiring.WiringModel1
                    Me._wiringCount = generalWiring.WiringCount1
                    If (generalWiring.Wiring2) IsNot Nothing AndAlso Me.ChildDatas.Count = 1 Then
                        Dim wiring As ElectricPhysicalQuantity = CType(Me.ChildDatas(0), ElectricPhysicalQuantity)
                        If wiring.ComponentType = AzComponentType.配线 Then
                            wiring._wiringModel = generalWiring.WiringModel2
                            wiring._wiringCount = generalWiring.WiringCount2
                            wiring.RefreshData()
                        End If
                    End If
                Case AzComponentType.配线
                    ' A standalone wire's specification is its component Name.
                    Me._wiringModel = Me.QuantityItem.KindProject.GetComponentById(Me.PropertyId).Name
            End Select

            Return True
        End Function

        ''' <summary>
        ''' 重新计算工程量
        ''' </summary>
        Protected Overrides Sub ReCalculate()
            ' The base recalculation runs first and the wiring amount is built on the Subtotal it
            ' leaves. Records with a specification get round((Subtotal + reserveValue) × count ×
            ' multiple × Factor) to CalcDigit places. For example, Subtotal 10, reserve 2, count
            ' 3, multiple 1 and factor 1.05 give 37.8. A factor type without a specification
            ' instead has its total set to Subtotal × multiple × Factor, with no reserve or count.
            MyBase.ReCalculate()

            If Not String.IsNullOrEmpty(Me._wiringModel) Then
                Me._wiringQuantity = Math.Round((Me.Subtotal + Me.reserveValue) * Me._wiringCount * Me.GetMultipleValue * Me.Factor, CInt(Me.QuantityItem.KindProject.SingleProject.CalcDigit))
            ElseIf ComponentMethod.IsNeedFactorComponent(Me.ComponentType) Then
                Me.SetTotalValue(Math.Round(Me.Subtotal * Me.GetMultipleValue * Me.Factor, CInt(Me.QuantityItem.KindProject.SingleProject.CalcDigit)))
            End If
        End Sub

        ''' <summary>
        ''' Constructors that leave every wiring field at its default: empty specification, count 0,
        ''' factor 1 and no reserves.
        ''' </summary>
        Friend Sub New(ByVal physicalQuantityItem As PhysicalQuantityItem, ByVal name As String)
            MyBase.New(physicalQuantityItem, name)
        End Sub

        Friend Sub New(ByVal physicalQuantityItem As PhysicalQuantityItem, ByVal groupData As PhysicalGroup3D)
            MyBase.New(physicalQuantityItem, groupData)
        End Sub

        Friend Sub New(ByVal physicalQuantityItem As PhysicalQuantityItem, ByVal systemData As AzSystemBase)
            MyBase.New(physicalQuantityItem, systemData)
        End Sub

        ''' <summary>
        ''' 以参数方式初始化实物量数据
        ''' </summary>
        ''' <param name="physicalQuantityItem">工程量数据项</param>
        ''' <param name="systemData">工程量数据项所在系统</param>
        ''' <param name="propertyId">工程量数据对应的构件对象的ID值</param>
        ''' <param name="isUserAdd">指示实物量数据是否用户手工添加</param>
        ''' <param name="isCreateChildComponent">是否同时创建子构件(如配线构件自动创建子配线)</param>
        Friend Sub New(ByVal physicalQuantityItem As PhysicalQuantityItem, ByVal systemData As AzSystemBase, ByVal propertyId As Integer, ByVal isUserAdd As Boolean, Optional ByVal isCreateChildComponent As Boolean = True)
            MyBase.New(physicalQuantityItem, systemData, propertyId, isUserAdd)
            ' Wiring fields are filled per component type after the base constructor has set
            ' ComponentType. Pipe-carrying types take the pipe model as their name and the first
            ' wire's specification and count. When the component has a second wire and
            ' isCreateChildComponent is set, a child record is built for the id
            ' GetTransferPropertyId returns for that wire (index 2 for pipe types, index 1 for
            ' 普通配线). The child gets a blank name and the second wire's count before being
            ' attached.
            Select Case Me.ComponentType
                Case AzComponentType.配线配管
                    Dim wiringPipe As WiringPipe = CType(Me.QuantityItem.KindProject.GetComponentById(propertyId), WiringPipe)
                    Me.SetComponentName(wiringPipe.PipeModel)
                    Me._wiringModel = wiringPipe.WiringModel1
                    Me._wiringCount = wiringPipe.WiringCount1
                    If isCreateChildComponent AndAlso wiringPipe.Wiring2 IsNot Nothing Then
                        Dim transferId As Integer() = Me.QuantityItem.KindProject.GetTransferPropertyId(propertyId)
                        Dim workBookData100102 As ElectricPhysicalQuantity = New ElectricPhysicalQuantity(physicalQuantityItem, systemData, transferId(2), isUserAdd, True)
                        workBookData100102.SetComponentName("")
                        workBookData100102._wiringCount = wiringPipe.WiringCount2
                        Me.AddChildData(workBookData100102, False)
                    End If
                Case AzComponentType.金属软管配线
                    Dim metalPipeWiring As MetalPipeWiring = CType(Me.QuantityItem.KindProject.GetComponentById(propertyId), MetalPipeWiring)
                    Me.SetComponentName(metalPipeWiring.PipeModel)
                    Me._wiringModel = metalPipeWiring.WiringModel1
                    Me._wiringCount = metalPipeWiring.WiringCount1
                    If isCreateChildComponent AndAlso metalPipeWiring.Wiring2 IsNot Nothing Then
                        Dim transferId As Integer() = Me.QuantityItem.KindProject.GetTransferPropertyId(propertyId)
                        Dim workBookData100102 As ElectricPhysicalQuantity = New ElectricPhysicalQuantity(physicalQuantityItem, systemData, transferId(2), isUserAdd, True)
                        workBookData100102.SetComponentName("")
                        workBookData100102._wiringCount = metalPipeWiring.WiringCount2
                        Me.AddChildData(workBookData100102, False)
                    End If
                Case AzComponentType.普通配线
                    Dim generalWiring As GeneralWiring = CType(Me.QuantityItem.KindProject.GetComponentById(propertyId), GeneralWiring)
                    ' 普通配线 is named "桥架配线" when laid in a tray and by its enum name otherwise,
                    ' matching the Name getter.
                    If generalWiring.LayType = WiringLayType.桥架 Then
                        Me.SetComponentName("桥架配线")
                    Else
                        Me.SetComponentName(Me.ComponentType.ToString)
                    End If
                    Me._wiringModel = generalWiring.WiringModel1
                    Me._wiringCount = generalWiring.WiringCount1
                    If isCreateChildComponent AndAlso generalWiring.Wiring2 IsNot Nothing Then
                        Dim transferId As Integer() = Me.QuantityItem.KindProject.GetTransferPropertyId(propertyId)
                        Dim workBookData100102 As ElectricPhysicalQuantity = New ElectricPhysicalQuantity(physicalQuantityItem, systemData, transferId(1), isUserAdd, True)
                        workBookData100102.SetComponentName("")
                        workBookData100102._wiringCount = generalWiring.WiringCount2
                        Me.AddChildData(workBookData100102, False)
                    End If
                ' A standalone wire counts as one wire whose specification is its component name.
                ' Every other type keeps count 0 and an empty specification, so ReCalculate
                ' computes no wiring quantity for it.
                Case AzComponentType.配线
                    Me.SetComponentName(Me.ComponentType.ToString)
                    Me._wiringCount = 1
                    Me._wiringModel = Me.QuantityItem.KindProject.GetComponentById(propertyId).Name
                Case Else
                    Me._wiringCount = 0
            End Select
        End Sub

        Friend Sub New(ByVal physicalQuantityItem As PhysicalQuantityItem, ByVal systemData As AzSystemBase, ByVal propertyId As Integer, ByVal computeItemName As ComputationalItemType, ByVal isComputeRulesGroup As Boolean, ByVal isUserAdd As Boolean, Optional ByVal isCreateChildComponent As Boolean = True)
            MyBase.New(physicalQuantityItem, systemData, propertyId, CUInt(computeItemName) <> 0, isComputeRulesGroup, isUserAdd)
            ' Same per-type setup as the previous overload. The base receives whether
            ' computeItemName is nonzero, and each child wire is built through this same overload,
            ' so the compute item and rules-group flag carry over to it.
            Select Case Me.ComponentType
                Case AzComponentType.配线配管
                    Dim wiringPipe As WiringPipe = CType(Me.QuantityItem.KindProject.GetComponentById(propertyId), WiringPipe)
                    Me.SetComponentName(wiringPipe.PipeModel)
                    Me._wiringModel = wiringPipe.WiringModel1
                    Me._wiringCount = wiringPipe.WiringCount1
                    If isCreateChildComponent AndAlso wiringPipe.Wiring2 IsNot Nothing Then
                        Dim transferId As Integer() = Me.QuantityItem.KindProject.GetTransferPropertyId(propertyId)
                        Dim workBookData100102 As ElectricPhysicalQuantity = New ElectricPhysicalQuantity(physicalQuantityItem, systemData, transferId(2), computeItemName, isComputeRulesGroup, isUserAdd, True)
                        workBookData100102.SetComponentName("")
                        workBookData100102._wiringCount = wiringPipe.WiringCount2
                        Me.AddChildData(workBookData100102, False)
                    End If
                Case AzComponentType.金属软管配线
                    Dim metalPipeWiring As MetalPipeWiring = CType(Me.QuantityItem.KindProject.GetComponentById(propertyId), MetalPipeWiring)
                    Me.SetComponentName(metalPipeWiring.PipeModel)
                    Me._wiringModel = metalPipeWiring.WiringModel1
                    Me._wiringCount = metalPipeWiring.WiringCount1
                    If isCreateChildComponent AndAlso metalPipeWiring.Wiring2 IsNot Nothing Then
                        Dim transferId As Integer() = Me.QuantityItem.KindProject.GetTransferPropertyId(propertyId)
                        Dim workBookData100102 As ElectricPhysicalQuantity = New ElectricPhysicalQuantity(physicalQuantityItem, systemData, transferId(2), computeItemName, isComputeRulesGroup, isUserAdd, True)
                        workBookData100102.SetComponentName("")
                        workBookData100102._wiringCount = metalPipeWiring.WiringCount2
                        Me.AddChildData(workBookData100102, False)
                    End If
                Case AzComponentType.普通配线
                    Dim generalWiring As GeneralWiring = CType(Me.QuantityItem.KindProject.GetComponentById(propertyId), GeneralWiring)
                    If generalWiring.LayType = WiringLayType.桥架 Then
                        Me.SetComponentName("桥架配线")
                    Else
                        Me.SetComponentName(Me.ComponentType.ToString)
                    End If
                    Me._wiringModel = generalWiring.WiringModel1
                    Me._wiringCount = generalWiring.WiringCount1
                    If isCreateChildComponent AndAlso generalWiring.Wiring2 IsNot Nothing Then
                        Dim transferId As Integer() = Me.QuantityItem.KindProject.GetTransferPropertyId(propertyId)
                        Dim workBookData100102 As ElectricPhysicalQuantity = New ElectricPhysicalQuantity(physicalQuantityItem, systemData, transferId(1), computeItemName, isComputeRulesGroup, isUserAdd, True)
                        workBookData100102.SetComponentName("")
                        workBookData100102._wiringCount = generalWiring.WiringCount2
                        Me.AddChildData(workBookData100102, False)
                    End If
                Case AzComponentType.配线
                    Me.SetComponentName(Me.ComponentType.ToString)
                    Me._wiringCount = 1
                    Me._wiringModel = Me.QuantityItem.KindProject.GetComponentById(propertyId).Name
                Case Else
                    Me._wiringCount = 0
            End Select
        End Sub

        Friend Sub New(ByVal physicalQuantityItem As PhysicalQuantityItem, ByVal systemData As AzSystemBase, ByVal propertyId As Integer, ByVal isComputeRulesGroup As Boolean, ByVal isSingleComputeRules As Boolean, ByVal isUserAdd As Boolean, Optional ByVal isCreateChildComponent As Boolean = True)
            MyBase.New(physicalQuantityItem, systemData, propertyId, isComputeRulesGroup, isSingleComputeRules, isUserAdd)
            ' Same per-type setup as the other propertyId overloads.
            ' AddChildSingleQuantityToPhysicalQuantityData uses this overload to create its
            ' single-rule child records.
            Select Case Me.ComponentType
                Case AzComponentType.配线配管
                    Dim wiringPipe As WiringPipe = CType(Me.QuantityItem.KindProject.GetComponentById(propertyId), WiringPipe)
                    Me.SetComponentName(wiringPipe.PipeModel)
                    Me._wiringModel = wiringPipe.WiringModel1
                    Me._wiringCount = wiringPipe.WiringCount1
                    If isCreateChildComponent AndAlso wiringPipe.Wiring2 IsNot Nothing Then
                        Dim transferId As Integer() = Me.QuantityItem.KindProject.GetTransferPropertyId(propertyId)
                        Dim workBookData100102 As ElectricPhysicalQuantity = New ElectricPhysicalQuantity(physicalQuantityItem, systemData, transferId(2), isComputeRulesGroup, isUserAdd)
                        workBookData100102.SetComponentName("")
                        workBookData100102._wiringCount = wiringPipe.WiringCount2
                        Me.AddChildData(workBookData100102, False)
                    End If
                Case AzComponentType.金属软管配线
                    Dim metalPipeWiring As MetalPipeWiring = CType(Me.QuantityItem.KindProject.GetComponentById(propertyId), MetalPipeWiring)
                    Me.SetComponentName(metalPipeWiring.PipeModel)
                    Me._wiringModel = metalPipeWiring.WiringModel1
                    Me._wiringCount = metalPipeWiring.WiringCount1
                    If isCreateChildComponent AndAlso metalPipeWiring.Wiring2 IsNot Nothing Then
                        Dim transferId As Integer() = Me.QuantityItem.KindProject.GetTransferPropertyId(propertyId)
                        Dim workBookData100102 As ElectricPhysicalQuantity = New ElectricPhysicalQuantity(physicalQuantityItem, systemData, transferId(2), isComputeRulesGroup, isUserAdd)
                        workBookData100102.SetComponentName("")
                        workBookData100102._wiringCount = metalPipeWiring.WiringCount2
                        Me.AddChildData(workBookData100102, False)
                    End If
                Case AzComponentType.普通配线
                    Dim generalWiring As GeneralWiring = CType(Me.QuantityItem.KindProject.GetComponentById(propertyId), GeneralWiring)
                    If generalWiring.LayType = WiringLayType.桥架 Then
                        Me.SetComponentName("桥架配线")
                    Else
                        Me.SetComponentName(Me.ComponentType.ToString)
                    End If
                    Me._wiringModel = generalWiring.WiringModel1
                    Me._wiringCount = generalWiring.WiringCount1
                    If isCreateChildComponent AndAlso generalWiring.Wiring2 IsNot Nothing Then
                        Dim transferId As Integer() = Me.QuantityItem.KindProject.GetTransferPropertyId(propertyId)
                        Dim workBookData100102 As ElectricPhysicalQuantity = New ElectricPhysicalQuantity(physicalQuantityItem, systemData, transferId(1), isComputeRulesGroup, isUserAdd)
                        workBookData100102.SetComponentName("")
                        workBookData100102._wiringCount = generalWiring.WiringCount2
                        Me.AddChildData(workBookData100102, False)
                    End If
                Case AzComponentType.配线
                    Me.SetComponentName(Me.ComponentType.ToString)
                    Me._wiringCount = 1
                    Me._wiringModel = Me.QuantityItem.KindProject.GetComponentById(propertyId).Name
                Case Else
                    Me._wiringCount = 0
            End Select
        End Sub

        Friend Sub New(ByVal physicalQuantityItem As PhysicalQuantityItem, ByVal nodeData As XmlElement)
            MyBase.New(physicalQuantityItem, nodeData)
            ' Only component data carries wiring attributes. CByte throws when WiringCount is not
            ' a number from 0 to 255, and CDbl throws on a non-numeric Factor or WiringQuantity.
            ' The two reserve expressions are validated together and both are cleared if the
            ' combination fails. The wiring quantity is taken as stored, not recomputed.
            If Me.IsComponentData Then
                Me._wiringModel = nodeData.GetAttribute("WiringModel")
                Me._wiringCount = CByte(nodeData.GetAttribute("WiringCount"))
                Me._reserveUser = nodeData.GetAttribute("Reserve")
                Me._reserveGraphic = nodeData.GetAttribute("ReserveGraphic")
                If Not StringOperate.CalcSimpleStrValue3($"{Me._reserveUser}+{Me._reserveGraphic}".Trim("+"c), Me.reserveValue) Then
                    Me._reserveUser = ""
                    Me._reserveGraphic = ""
                End If
                Me._factor = CDbl(nodeData.GetAttribute("Factor"))
                Me._wiringQuantity = CDbl(nodeData.GetAttribute("WiringQuantity"))
            End If
        End Sub

        ''' <summary>
        ''' Works only for component data that is not already under a single rule. Existing children
        ''' are removed, and one child is made for each single quantity item whose compute item name
        ''' matches this record's. Each child is flagged as a single-rule record and holds that
        ''' item's quantity and formula. Returns the new children, or Nothing when the record does
        ''' not qualify, so Nothing and an empty list mean different things.
        ''' </summary>
        Public Overrides Function AddChildSingleQuantityToPhysicalQuantityData() As List(Of PhysicalQuantity)
            Dim result As List(Of PhysicalQuantity) = Nothing
            If Me.IsComponentData AndAlso Not Me.IsSingleComputeRules Then
                Me.RemoveChildData()
                result = New List(Of PhysicalQuantity)
                Dim p = Me
                Dim workBookData100102 As ElectricPhysicalQuantity = Nothing
                For Each singleQuantity As ComponentsPartsModel In Me.SingleQuantityItem
                    If singleQuantity.ComputeItemName.ToString = p.ComputeItemName Then
                        workBookData100102 = New ElectricPhysicalQuantity(Me.QuantityItem, Me.System, Me.PropertyId, False, True, False, True)
                        workBookData100102.AddQuantity(singleQuantity)
                        workBookData100102.Formula = singleQuantity.Formula
                        p.AddChildData(workBookData100102, True)
                        result.Add(workBookData100102)
                    End If
                Next
            End If
            Return result
        End Function

        Friend Overrides Sub Clear()
            ' User-added records stay intact. Others clear the base data and reset the wiring
            ' quantity to 0, while specification, count, reserves and factor are kept.
            If Me.IsUserAdd Then
                Return
            End If
            MyBase.Clear()
            Me._wiringQuantity = 0
        End Sub

        Friend Overrides Function CopyFrom(ByVal otherPhysical As PhysicalQuantity) As Boolean
            ' The base copy runs first. A different component type or a non-electric source ends
            ' the copy there with True, so only base data is taken.
            If Not MyBase.CopyFrom(otherPhysical) Then
                Return False
            End If
            If Me.ComponentType <> otherPhysical.ComponentType OrElse Not TypeOf otherPhysical Is ElectricPhysicalQuantity Then
                Return True
            End If
            Dim other As ElectricPhysicalQuantity = CType(otherPhysical, ElectricPhysicalQuantity)
            ' The factor is copied only for types that need one. For user-added records, the
            ' source's graphic reserve is folded into the manual expression the same way
            ' DeserializeFromXmlNode does ("0.5" with manual "1" becomes "0.5+1"), and the
            ' record's own graphic reserve is kept. Other records copy the graphic reserve as is.
            If ComponentMethod.IsNeedFactorComponent(Me.ComponentType) Then
                Me._factor = other._factor
            End If
            Me._reserveUser = other._reserveUser
            If Me.IsUserAdd Then '自定义添加的实物量
                If String.IsNullOrEmpty(Me._reserveUser) Then
                    Me._reserveUser = other._reserveGraphic
                ElseIf Me._reserveUser.StartsWith("-") Then
                    Me._reserveUser = $"{other._reserveGraphic}{Me._reserveUser}".Trim("+"c)
                Else
                    Me._reserveUser = $"{other._reserveGraphic}+{Me._reserveUser}".Trim("+"c)
                End If
            Else
                Me._reserveGraphic = other._reserveGraphic
            End If
            ' reserveValue and the wiring quantity are copied from the source instead of
            ' recomputed, so they match the source even where the reserve texts differ.
            Me.reserveValue = other.reserveValue
            Me._wiringModel = other._wiringModel
            Me._wiringCount = other._wiringCount
            Me._wiringQuantity = other._wiringQuantity
            Return True
        End Function

        Friend Overrides Function WriteToXml(ByVal nodeParent As XmlElement) As XmlElement
            Dim e As XmlElement = MyBase.WriteToXml(nodeParent)
            ' Wiring attributes are written only for component data, matching what the XML
            ' constructor reads back. The element is appended to nodeParent here, so callers get
            ' it already attached.
            If Me.IsComponentData Then
                e.SetAttribute("WiringModel", Me.WiringModel())
                e.SetAttribute("WiringCount", Me.WiringCount().ToString)
                e.SetAttribute("Reserve", Me._reserveUser)
                e.SetAttribute("ReserveGraphic", Me._reserveGraphic)
                e.SetAttribute("Factor", Me._factor.ToString)
                e.SetAttribute("WiringQuantity", Me.WiringQuantity.ToString)
            End If
            nodeParent.AppendChild(e)
            Return e
        End Function

        Friend Sub CheckWiringCount()
            ' Resyncs a child wire's cached count with the second-wire count of its parent's
            ' component, but only when the parent is component data. The parent's component is
            ' cast to GeneralWiring, and the wiring quantity is not recalculated here.
            If Me.ComponentType = AzComponentType.配线 AndAlso Me.Parent IsNot Nothing Then
                Dim part As PhysicalQuantity = CType(Me.Parent, PhysicalQuantity)
                If Not part.IsComponentData Then
                    Return
                End If
                Dim generalWiring As GeneralWiring = CType(Me.QuantityItem.KindProject.GetComponentById(part.PropertyId), GeneralWiring)
                If generalWiring.WiringCount2 <> Me._wiringCount Then
                    Me._wiringCount = generalWiring.WiringCount2
                End If
            End If

        End Sub


    End Class
End Namespace
