''' <summary>
''' Girder record that also keeps an intersection-array index and a splice-element index.
''' </summary>
Public Class PointComGirderClass
    Inherits ComGirderClass
    '交点大数组中的序号
    Public pointfno As Integer
    '跨中拼接要素序号
    Public pointfid As Integer
    Public Sub New()

    End Sub
End Class
