''' <summary>
''' Declares six choices without explicit values, numbered zero to five, so a variable left unset
''' holds the first member.
''' </summary>
Public Enum CaptureRevitMode
    只取元素
    只取类型
    先类型值为空后取元素值
    先元素值为空后取类型值
    先类型属性后元素
    先元素属性后类型
End Enum
