''' <summary>
''' Values run 0, 1, 2 in order, so inserting a member renumbers every one after it.
''' </summary>
Public Enum CheckBeamInformationEnum
    updateColor '更新 更新完信息得更新颜色
    CopyColor   '复制颜色
    reduction '还原
End Enum
