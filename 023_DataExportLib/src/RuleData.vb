''' <summary>
''' Plain data holders with public fields and no behaviour: a rule record, a record that carries an
''' integer ruleId, and a name/value pair for characteristics.
''' </summary>
Public Class RuleData
    Public id As Integer

    Public pid As Integer

    Public name As String

    Public ruleValue As String

End Class

''' <summary>
''' Every field except id and ruleId is a String, so numeric-looking values stay as unparsed text.
''' </summary>
Public Class AutoQDDEData

    Public id As Integer

    Public ruleId As Integer
    ''' <summary>
    ''' parent_id is a String while id is an Integer, so matching one against the other needs a
    ''' conversion.
    ''' </summary>
    Public parent_id As String

    Public qd_no As String

    Public qd_name As String

    Public qd_dw As String

    Public countitem As String

    Public prop As String

    Public addstr As String

    Public calcrule As String

    Public express As String

    Public characteristics As String
End Class

''' <summary>
''' 特征内容的值
''' </summary>
Public Class CharacteristicsContent
    ''' <summary>
    ''' 构件名称
    ''' </summary>
    Public characteristicsName As String
    ''' <summary>
    ''' 构件的值
    ''' </summary>
    Public characteristicsValue As String

End Class
