Imports RaldaZa.AzBase3D
Imports RaldaZa.NetExtension

''' <summary>
''' 构件计算模式与非构件计算模式模型父类
''' </summary>
''' <remarks>每一个将每一个影响最终产生工程量的计算结果模型化</remarks>
Public Class ComponentsPartsModel
    ''' <summary>
    ''' 图元ID
    ''' </summary>
    Private ReadOnly _graphicId As Integer
    ''' <summary>
    ''' 楼层号
    ''' </summary>
    Private ReadOnly _floorNum As SByte
    Public ReadOnly Property FloorNum As SByte
        Get
            Return _floorNum
        End Get
    End Property
    ''' <summary>
    ''' 公式
    ''' </summary>
    Private _formula As String = ""
    ''' <summary>
    ''' 量值
    ''' </summary>
    Private _quantity As Double
    ''' <summary>
    ''' 区域ID
    ''' </summary>
    Private _regionId As Long
    ''' <summary>
    ''' 乘数
    ''' </summary>
    Private _multiple As Integer = 1
    ''' <summary>
    ''' 物理构件ID
    ''' </summary>
    ''' <remarks>物理构件可以理解为弯头、三通、管道类等构件、设备对象等</remarks>
    Private ReadOnly _systemId As Integer
    Public ReadOnly Property SystemId As Integer
        Get
            Return _systemId
        End Get
    End Property
    ''' <summary>
    ''' 物理构件属性ID
    ''' </summary>
    Private ReadOnly _propertyId As Integer
    Public ReadOnly Property PropertyId As Integer
        Get
            Return _propertyId
        End Get
    End Property
    Public ReadOnly Property GraphicId As Integer
        Get
            Return _graphicId
        End Get
    End Property
    ''' <summary>
    ''' 工程量项目名称
    ''' </summary>
    ''' <remarks>清单模式下，工程量名称用于绑定清单计算规则，定额模式下用于绑定定额子目</remarks>
    Private ReadOnly _computeItemName As ComputationalItemType
    Public ReadOnly Property ComputeItemName As ComputationalItemType
        Get
            Return _computeItemName
        End Get
    End Property
    ''' <summary>
    ''' 量值公式表达式
    ''' </summary>
    ''' <remarks>量值表达式的最终结果会被绑定到<seealso cref = "_quantity">数量</seealso>上以便重用。</remarks>
    Public Property Formula As String
        Get
            Return _formula
        End Get
        Set(ByVal value As String)
            ' A Nothing value throws here. Blank input after trimming, or text equal to the
            ' current formula, leaves both fields unchanged.
            value = value.Trim()
            If value.Length <= 0 OrElse value = _formula Then Return
            ' A plain number is stored as is; for example "12.5" sets Quantity to 12.5 without
            ' evaluation.
            If StringOperate.IsNumeric(value) Then
                _quantity = Convert.ToDouble(value)
                _formula = value
            Else
                Dim val As Double = 0
                ' When evaluation fails, Formula and Quantity keep their previous values and no
                ' error is raised.
                If StringOperate.CalcSimpleStrValue7(value, val) Then
                    _quantity = val
                    _formula = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' 量值
    ''' </summary>
    Public ReadOnly Property Quantity As Double
        Get
            Return _quantity
        End Get
    End Property
    Public ReadOnly Property RegionId As Long
        Get
            Return _regionId
        End Get
    End Property

    ''' <summary>
    ''' 乘数
    ''' </summary>
    Public Property Multiple As Integer
        Get
            Return _multiple
        End Get
        Set(ByVal value As Integer)
            ' Any integer is accepted, including zero and negatives; Multiple is not applied to
            ' Quantity in this class.
            _multiple = value
        End Set
    End Property
    ''' <summary>
    '''     构造一个工程量
    ''' </summary>
    ''' <param name = "graphicId">图元ID</param>
    ''' <param name="floorNum"></param>
    ''' <param name = "systemId">系统ID</param>
    ''' <param name = "propertyId">物理构件属性ID</param>
    ''' <param name="calcutItem">对应规则项ID</param>
    ''' <param name = "regionId">区域ID</param>
    Public Sub New(ByVal graphicId As Integer, floorNum As SByte, ByVal systemId As Integer, ByVal propertyId As Integer,
                   calcutItem As ComputationalItemType,
                   Optional ByVal regionId As Long = 0)
        _graphicId = graphicId
        _floorNum = floorNum
        _systemId = systemId
        _propertyId = propertyId
        _computeItemName = calcutItem
        _regionId = regionId
    End Sub
    ''' <summary>
    ''' 更新工程量数据
    ''' </summary>
    ''' <param name = "otherQuantity">需要更新的工程量数据</param>
    Public Sub Update(ByVal otherQuantity As ComponentsPartsModel)
        ' Equals is not overridden here, so this is a reference check. A Nothing argument passes
        ' it and throws on the field reads below.
        If Equals(otherQuantity) Then Return
        ' Data is taken only when the graphic, system and property ids all match; anything else is
        ' ignored silently.
        If Not (_propertyId = otherQuantity._propertyId AndAlso _systemId = otherQuantity._systemId) _
                OrElse Not (_graphicId = otherQuantity._graphicId) Then Return
        ' Only the formula text, its quantity and region are copied; Multiple keeps this
        ' instance's value.
        _formula = otherQuantity._formula
        _quantity = otherQuantity._quantity
        _regionId = otherQuantity._regionId
    End Sub
    Public Overrides Function ToString() As String
        ' For graphic 12, property 3 and formula "2*3", this gives "12(3):2*3=6".
        Return _graphicId & "(" & _propertyId.ToString() & "):" & Formula & "=" & _quantity.ToString()
    End Function
End Class
