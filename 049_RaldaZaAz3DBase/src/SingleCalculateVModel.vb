''' <summary>
''' 单体工程量计算结果视图模型
''' </summary>
Public Class SingleCalculateVModel

	Sub New()

	End Sub

	''' <summary>
	''' Copies one calculated quantity from a SingleRealityModel into the display fields. FamilyName
	''' is cleared, and the type goes straight to _typeName, so a source value of "未定义" still lets
	''' TypeName fall back to the property dictionary.
	''' </summary>
	Sub New(sModel As SingleRealityModel)
		Me.CalcuItemName = sModel.ComputeItemName
		Me.CalculateResult = sModel.Quantity
		Me.ElemId = sModel.GraphicId
		Me.ElemName = sModel.CtpName
		Me.FamilyName = ""
		Me._typeName = sModel.CtpType
		Me.FloorNumber = sModel.FloorNum
		Me.Formula = sModel.Formula
		Me.ProertyHashCode = sModel.PropertyId
		' The SpecialityName and TypeName getters read this dictionary while their value is still
		' "未定义", so it must not end up Nothing.
		Me.PropertyDic = sModel.PropertyDic

	End Sub

	''' <summary>
	''' 构件名称
	''' </summary>
	Public Property ElemName As String = ""

	''' <summary>
	''' 构件类型
	''' </summary>
	Public Property ElemTypeName As String = ""

    ''' <summary>
    ''' 专业
    ''' </summary>
    Private _specialityName As String = "未定义"
    Public Property SpecialityName As String
        Get
            ' Fills lazily: while the placeholder "未定义" remains, "专业类型" is looked up and cached
            ' once found. If the key is absent, the placeholder is returned and the lookup repeats
            ' on every read.
            If _specialityName = "未定义" Then
                If PropertyDic.ContainsKey("专业类型") Then
                    _specialityName = PropertyDic.Item("专业类型")
                End If
            End If
            Return _specialityName
        End Get
        Set(value As String)
            _specialityName = value
        End Set
    End Property

    ''' <summary>
    ''' 构件分类
    ''' </summary>
    Private _typeName As String = "未定义"
    Public Property TypeName As String
        Get
            ' Follows the same lazy rule as SpecialityName, keyed on "构件分类". Setting "未定义" again
            ' re-enables the lookup.
            If _typeName = "未定义" Then
                If PropertyDic.ContainsKey("构件分类") Then
                    _typeName = PropertyDic.Item("构件分类")
                End If
            End If
            Return _typeName
        End Get
        Set(value As String)
            _typeName = value
        End Set
    End Property

    ''' <summary>
    ''' 族名称
    ''' </summary>
    Public Property FamilyName As String = ""

	''' <summary>
	''' 计算公式
	''' </summary>
	Public Property Formula As String = ""

    ''' <summary>
    ''' 计算结果
    ''' </summary>
    Public Property CalculateResult As Double = 0


    ''' <summary>
    ''' 其他计算公式
    ''' </summary>
    Public Property OtherFormula As String = ""

    ''' <summary>
    ''' 构件Id
    ''' </summary>
    Public Property ElemId As Integer = -1


    ''' <summary>
    '''  构件计算结果单位
    ''' </summary>
    Public ReadOnly Property Unit As String
        Get
            ' Type 法兰 always reports "副", whatever the calculation item. Reading TypeName here may
            ' trigger its dictionary lookup.
            If TypeName = "法兰" Then
                Return "副"
            Else
                Return CommonBaseInfo.CalcuItemToUnit(CalcuItemName)
            End If
        End Get
    End Property
	''' <summary>
	''' Stays -1 unless it is set, for example by the SingleRealityModel constructor from
	''' PropertyId.
	''' </summary>
	Public Property ProertyHashCode As Integer = -1

	''' <summary>
	''' 单体属性列表
	''' </summary>
	Public Property PropertyDic As New Dictionary(Of String, String)

	''' <summary>
	''' 楼层编号
	''' </summary>
	Public Property FloorNumber As Integer = 0

    ''' <summary>
    ''' 计算方法
    ''' </summary>
    Public Property CalcuItemName As CalcuItemEnum = CalcuItemEnum.未知

End Class
