''' <summary>
''' Members take implicit values 0, 1 and 2; reordering them changes those values.
''' </summary>
Public Enum DrawingViewType As Integer
    ''' <summary>
    ''' 柱墙图
    ''' </summary>
    柱墙图
    ''' <summary>
    ''' 梁图
    ''' </summary>
    梁图
    ''' <summary>
    ''' 板图
    ''' </summary>
    板图
End Enum
