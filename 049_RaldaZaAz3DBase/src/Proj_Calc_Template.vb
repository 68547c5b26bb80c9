''' <summary>
''' Holds one calculation template row, keyed by ID and parent ID. Its rule text is kept alongside a
''' copy in which each "∑" becomes "且". The setter and the full constructor both rebuild that copy,
''' so the two stay in step.
''' </summary>
Public Class Proj_Calc_Template

#Region "属性"

	''' <summary>
	'''  ID
	''' </summary>
	''' <remarks></remarks>
	Public Property ID As Integer

	''' <summary>
	'''  父ID
	''' </summary>
	''' <remarks></remarks>
	Public Property PID As Integer

	''' <summary>
	'''  专业
	''' </summary>
	Public Property SpecialtyName As String

	''' <summary>
	'''  模板名称
	''' </summary>
	''' <remarks></remarks>
	Public Property Name As String

	''' <summary>
	'''  计算规则
	''' </summary>
	Public Property RuleValue As String
        Set(value As String)
            _RuleValue = value
            ' Replace runs on the new value, so assigning Nothing raises an error. For example,
            ' "A∑B" is stored here as "A且B".
            _ruleValueReplace = _RuleValue.Replace("∑", "且")
        End Set
        Get
            Return _RuleValue
        End Get
    End Property
	Private _rulevalue As String

	Public ReadOnly Property RuleValueReplace As String
        Get
            Return _ruleValueReplace
        End Get
    End Property
	Private _ruleValueReplace As String

	Public Property orderId As Integer = 1

#End Region

#Region "实例"

	Public Sub New()

	End Sub

	Public Sub New(id As Integer, pid As Integer, specialtyName As String, Name As String, ruleValue As String, Optional orderId As Integer = 1)
        _id = id
        _pid = pid
        _SpecialtyName = specialtyName
        _Name = Name
        ' The backing fields are written directly here, bypassing the setter, so the replaced copy
        ' has to be built in this constructor as well.
        _RuleValue = ruleValue
        _ruleValueReplace = _RuleValue.Replace("∑", "且")
        _orderId = orderId
	End Sub


#End Region

End Class
