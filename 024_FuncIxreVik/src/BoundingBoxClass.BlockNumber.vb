' BoundingBoxClass: what 069's block conversions (BlockChangeMainForm, EquipmentChangePreviewFrm) add to a block: its
' number in the list of extracted blocks (1-based), by which the preview names its rows.
Namespace Global.RebarChange
    Partial Public Class BoundingBoxClass
        Public Id As Integer
    End Class
End Namespace
