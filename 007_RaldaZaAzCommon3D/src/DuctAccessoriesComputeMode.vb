''' <summary>
''' Later members take the values 1 to 4 in declaration order, so reordering them changes their
''' numbers.
''' </summary>
Public Enum DuctAccessoriesComputeMode
    ''' <summary>
    ''' 未定义
    ''' </summary>
    未知 = 0
    ''' <summary>
    ''' 按中心线计算
    ''' </summary>
    按中心线计算
    ''' <summary>
    ''' 按直段交线计算
    ''' </summary>
    按直段交线计算
    ''' <summary>
    ''' 按大头计算
    ''' </summary>
    按大头计算
    ''' <summary>
    ''' 按斜线中心计算
    ''' </summary>
    按斜线中心计算
End Enum
