''' <summary>
''' One count-item setting for a type. CountItemOrder sorts these by orderIndex.
''' </summary>
Public Class ReportCountItem
	''' <summary>
	'''报表特性类型id
	''' </summary>
       Public id As Integer
	''' <summary>
	'''专业名称
	''' </summary>
       Public specName As String
	''' <summary>
	'''类型名称
	''' </summary>
       Public typename As String
       ''' <summary>
       '''统计项名称
       ''' </summary>
       Public countItem As String
	''' <summary>
	'''顺序号
	''' </summary>
       Public orderIndex As Integer
	''' <summary>
	'''启用状态
	''' </summary>
       Public state As Integer
       ''' <summary>
       ''' Copies field by field, so a new field must also be added here.
       ''' </summary>
       Public Function ToCopy() As ReportCountItem
           Dim newc As New ReportCountItem
           newc.id = Me.id
           newc.specName = Me.specName
           newc.typename = Me.typename
           newc.countItem = Me.countItem
           newc.orderIndex = Me.orderIndex
           newc.state = Me.state
           Return newc
       End Function
   End Class
