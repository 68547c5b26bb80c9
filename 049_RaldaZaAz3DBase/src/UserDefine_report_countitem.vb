''' <summary>
''' Stores one report count-item setting: the calculation item for a specialty and component type,
''' its order index and an enabled state. Each value is exposed through a property over a private
''' field.
''' </summary>
Public Class userdefine_report_countitem

	''' <summary>
	''' The properties pass values straight through with no checks, so any integer or Nothing string
	''' is stored and read back as given.
	''' </summary>
	Private _id As Integer
	Private _specName As String
	Private _typename As String
	Private _countItem As String
	Private _orderIndex As Integer
	Private _state As Integer

#Region "属性"
	''' <summary>
	''' 主键
	''' </summary>
	Public Property id As Integer
		Get
			Return _id
		End Get
		Set(value As Integer)
			_id = value
		End Set
	End Property

	''' <summary>
	''' 专业
	''' </summary>
	Public Property SpecName As String
		Get
			Return _specName
		End Get
		Set(value As String)
			_specName = value
		End Set
	End Property

	''' <summary>
	''' 构件类型
	''' </summary>
	Public Property TypeName As String
		Get
			Return _typename
		End Get
		Set(value As String)
			_typename = value
		End Set
	End Property

	''' <summary>
	''' 计算项目
	''' </summary>
	Public Property CountItem As String
		Get
			Return _countItem
		End Get
		Set(value As String)
			_countItem = value
		End Set
	End Property

	''' <summary>
	''' 排序号
	''' </summary>
	Public Property OrderIndex As Integer
		Get
			Return _orderIndex
		End Get
		Set(value As Integer)
			_orderIndex = value
		End Set
	End Property

	''' <summary>
	''' 是否启用
	''' </summary>
	Public Property State As Integer
		Get
			Return _state
		End Get
		Set(value As Integer)
			_state = value
		End Set
	End Property
#End Region
End Class
