' The kinds of conversion whose result the preview (ComPreviewFrm) and its batch change (BatchModifideFrm) show: walls
' (wallChangleClass) or doors and windows (MCDChangleClass). The tree lacks the enum; written from its users.
Public Enum PreviewChangeType
    wallChange
    DoorOrWinDow
End Enum
