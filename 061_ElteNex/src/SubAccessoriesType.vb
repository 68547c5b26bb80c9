''' <summary>
''' 配件类型
''' </summary>
Public Enum SubAccessoriesType
    通用
    乙字弯头
End Enum
