''' <summary>
''' One review report row; Floor starts at 0 and IsChecked at False until the row is selected.
''' </summary>
Friend Class AzSpecShowReusltModel
    ''' <summary>
    ''' 规范
    ''' </summary>
    Property SpecName As String
    ''' <summary>
    ''' 类别
    ''' </summary>
    Property CptType As String
    ''' <summary>
    ''' 构建
    ''' </summary>
    Property CptName As String
    ''' <summary>
    ''' 构件项
    ''' </summary>
    Property ComputeItemName As String
    ''' <summary>
    ''' 楼层
    ''' </summary>
    Property Floor As Integer = 0
    ''' <summary>
    ''' 是否勾选
    ''' </summary>
    Property IsChecked As Boolean
End Class
