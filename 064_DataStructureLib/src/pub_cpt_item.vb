''' <summary>
''' Plain record of integer keys and integer type, order and ID numbers, plus name and description
''' text.
''' </summary>
Public Class pub_cpt_item

    Public pid As Integer
    Public id As Integer

    Public name As String

    Public descript As String

    '图元类型
    Public graphytype As Integer
    '顺序号
    Public orderid As Integer
    'RevitID
    Public revitid As Integer
End Class
