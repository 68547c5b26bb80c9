''' <summary>
''' Holds one field's print settings as public fields with defaults: near horizontal and centered
''' vertical alignment, width 100, no wrapping, lines drawn, and no bound DataColumn.
''' </summary>
Public Class PrintField
    Public Alignment As StringAlignment = StringAlignment.Near
    Public LineAlignment As StringAlignment = StringAlignment.Center
    Public width As Single = 100
    Public PrentTitle As String
    Public AutoWrap As Boolean = False
    Public actualHeight As Single  '实际高度
    Public className As String = "" ' 属性值  是否根据条件
    Public IsDrawLin As Boolean = True '是否绘制线
    Public title1 As String = "" ' 多列中同一标题
    Public dtColumn As DataColumn = Nothing
End Class
