Namespace DB
    ''' <summary>
    ''' Values default to 0, 1, 2 in declaration order; reordering changes them.
    ''' </summary>
    Public Enum EPropertyParamType
        ''' <summary>
        ''' 全部的属性参数
        ''' </summary>
        AllProperty

        ''' <summary>
        ''' 参与计算的属性参数
        ''' </summary>
        CalProperty

        ''' <summary>
        ''' 参与UI显示的属性参数
        ''' </summary>
        UIProperty
    End Enum
End Namespace
