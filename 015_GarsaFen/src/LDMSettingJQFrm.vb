' The 技巧 (tips) window of the ceiling-height and floor-finish settings windows (NQMSettingFrm's 技巧 button), which
' the tree lacks: written from its caller and from its sibling LDMQJJQFrm (楼地面起卷's tips). Its tip picture is not
' in the tree, so the picture box stays empty.
Public Class LDMSettingJQFrm
End Class
