''' <summary>
''' Classifies pipe components such as elbow, tee, reducer and valve; 未定义 is value zero and the
''' default.
''' </summary>
Public Enum ComponentTypeEnunm
    未定义
    弯头
    接头
    三通
    四通
    大小头
    阀门
    管类型

End Enum
