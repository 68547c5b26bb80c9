' Plain data records: RuleData holds a rule with id, pid, name and value, and AutoQDDEData links
' to a parent object whose dataBaseId becomes its stored parent id.
Namespace TJ
    Public Class RuleData

        Public id As Integer
        Public pid As Integer
        Public name As String
        Public ruleValue As String

    End Class

    Public Class AutoQDDEData
        Public id As Integer
        Public ruleId As Integer
        Public parent_id As String
        Public qd_no As String
        Public qd_name As String
        Public qd_dw As String
        Public countitem As String
        Public prop As String
        Public addstr As String
        Public calcrule As String
        Public express As String
        Public parent As AutoQDDEData

        Public dataBaseId As Integer

        '获取转化为数据库的父======
        Public Function GetPrentId() As String

            ' Entries without a parent get an empty string instead of an id.
            If parent Is Nothing Then
                Return ""
            End If
            ' A parent with dataBaseId 57 gives "57"; if the parent's dataBaseId was never
            ' assigned, the Integer default gives "0".
            Return CStr(parent.dataBaseId)
        End Function


    End Class

End Namespace
