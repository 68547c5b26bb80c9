' The warning kind of a tree row (LevelSelectForm's rows), missing from the tree: written from its one caller, which
' passes 无 (none) as the row's order.
Public Enum WarningType
    无 = 0
End Enum
