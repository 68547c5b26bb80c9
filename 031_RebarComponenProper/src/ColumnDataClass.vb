Public Class ColumnDataClass
    Public Id As String = "" '编号
    Public zbjzb As String = "" '柱顶标高
    Public zj As String = "" '柱筋规格直径
    Public kzdj As String = "" '控制点距离
    Public hntqd As String = "" '混凝土强度
    ''' <summary>
    ''' Created with each instance, so the list is never Nothing and starts empty.
    ''' </summary>
    Public gj As New List(Of String) '钢筋
End Class
