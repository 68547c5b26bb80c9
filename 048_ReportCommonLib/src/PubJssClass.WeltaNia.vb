''' <summary>
''' The rest of PubJssClass that 034's floor filter (FloorFilterFrm) reads: the label of the merged (合并) quantities
''' beside ShouG (手工计算), the label of the manual ones. The tree does not give the text; "合并计算" is chosen here.
''' </summary>
Partial Public Class PubJssClass
    Public Shared union As String = "合并计算"
End Class
