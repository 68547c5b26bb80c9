''' <summary>
''' 材料大类
''' </summary>
Friend Enum MaterialCategoryEnum
    ''' <summary>
    ''' 材料
    ''' </summary>
    材料

    ''' <summary>
    ''' 商品砼
    ''' </summary>
    商品砼

    ''' <summary>
    ''' 半成品
    ''' </summary>
    半成品

    ''' <summary>
    ''' 沥青砼
    ''' </summary>
    沥青砼

    ''' <summary>
    ''' 主材
    ''' </summary>
    主材

    ''' <summary>
    ''' 人工
    ''' </summary>
    人工

    ''' <summary>
    ''' 设备
    ''' </summary>
    设备

    ''' <summary>
    ''' 机械
    ''' </summary>
    机械
End Enum
