Option Explicit On
Public Class PropertyData
    Public propertyName As String = ""     '参数名称,enProperty.cName
    Public oldPropertyName As String = ""  '旧参数名称,enProperty.cOldName
    Public propertyValue As String = ""    '参数值,enProperty.cValue
    Public valueType As Integer = 0       '值类型,0=值，1=下垃列表,2=日期,3=单位值，4=单位下垃列表，5=布尔型
    Public valueList() As String = Nothing      '下垃列表的值
    Public unit As String = ""     '单位
    Public bExtend As Integer = 0  ' 0=正常，1=不扩展，2=不自动排序，4=不折行，128=对象后面带单位
    Public bBelong As Integer = 0   '归属：0 = 构件或连接件属性，1=类型属性

End Class
