''' <summary>
''' Three material choices, with underlying values 0, 1 and 2 in declaration order.
''' </summary>
Public Enum EnumFSCMaterial
    聚氨酯
    水泥基
    卷材
End Enum
