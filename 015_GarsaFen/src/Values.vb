Public Class Values
    ''' <summary>
    ''' PI
    ''' </summary>
    ''' <remarks></remarks>
    Public Const PI As Double = 3.14159265358979
    ''' <summary>
    ''' 常数:角度转弧度
    ''' </summary>
    ''' <remarks></remarks>
    Public Const DEGTORAD As Double = 0.017453292519943278
End Class
