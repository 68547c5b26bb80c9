''' <summary>
''' Names of the property classes (the Name of a class in the property file that RevitDBOClass.NewInitProPerties
''' reads) that the program attaches by name: RevitDBOClass.GetEntity(EntityClassNameEnum.X.ToString, doc). 055 asks
''' for class 67 by number when it gives a level its floor properties, so 楼层属性 is 67; the other numbers are the
''' library's own.
''' </summary>
Public Enum EntityClassNameEnum
    楼层属性 = 67
    门窗视图范围 = 68
    板面筋 = 101
    板底筋 = 102
    板负筋 = 103
    跨板面筋 = 104
    板温度筋 = 105
    中间层筋 = 106
End Enum

''' <summary>
''' Names of the properties that the program reads and writes by name (RevitDBOClass.GetPropertyValue /
''' SetPropertyValue): each constant is the property's name.
''' </summary>
Public NotInheritable Class EntityPropertyNameEnum
    Private Sub New()
    End Sub

    Public Const 构件类型 As String = "构件类型"
    Public Const 板类型 As String = "板类型"
End Class
