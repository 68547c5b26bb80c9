''' <summary>
''' Holds an element's downward and upward insertion-bar lengths, both zero by default.
''' </summary>
Public Class InsDataClass
    Public downHeight As Double = 0 '向下插筋=默认锚固+插筋
    Public upHeight As Double = 0 '向上插筋=插筋长度
End Class
