''' <summary>
''' Every property is a String with a default that is never Nothing.
''' </summary>
<Serializable>
Public Class RebarStructClass
    Public Property FloorNumber As String = ""   '楼层号
    ''' <summary>
    ''' 框支梁
    ''' </summary>
    ''' <returns></returns>
    Public Property Kzdj As String = "框支梁" '框支构件
    Public Property Hjlb As String = "墙身" '环境类别
End Class
