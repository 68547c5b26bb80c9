''' <summary>
''' A point entity whose data and drawing all come from DXFCirle.
''' </summary>
Public Class DXFPoint
    Inherits DXFCirle
End Class
