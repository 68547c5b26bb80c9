''' <summary>
''' Holds shared project defaults: paper type, paper id, view position and 1/32 scale.
''' </summary>
Public Class Prjparam

    Public Shared papertype As Integer = 0
    Public Shared paperid As Integer = 1
    Public Shared curViewx As Double = 5000000
    Public Shared curViewy As Double = 5000000
    Public Shared scale As Double = 1 / 32

End Class
