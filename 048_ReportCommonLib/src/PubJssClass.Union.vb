''' <summary>
''' The rest of PubJssClass for this library: its callers also read the floor number and class name
''' of merged (合并) quantities. The shared helpers themselves (GetPrjName, CTDbl, SgFloornum,
''' sgCptClass, bbKCol, ...) are 079's PubJssClass.vb, built here too (see the project file).
''' </summary>
Partial Public Class PubJssClass
    ''' <summary>合并量的构件类别</summary>
    Public Shared unionCptClass As String = "合并"
    ''' <summary>
    ''' 合并量的楼层号: a floor number of its own beside SgFloornum (1000, 手工), which no drawn
    ''' floor takes. The tree does not give the value; 1001 is chosen here.
    ''' </summary>
    Public Shared unionFloorNum As Integer = 1001
End Class
