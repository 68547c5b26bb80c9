''' <summary>
''' Holds two integer and nine string public fields with no logic; unassigned strings stay Nothing
''' and integers stay zero.
''' </summary>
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
End Class
