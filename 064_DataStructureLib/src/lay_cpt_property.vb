Public Class lay_cpt_property
    ''' <summary>
    ''' 吊点标注数据类
    ''' </summary>
    ''' <remarks>吊点ID</remarks>
    Public pid As Integer
    ''' <summary>
    ''' 第一吊点UpHeight
    ''' </summary>
    ''' <remarks></remarks>
    Public pt1x As Double
    ''' <summary>
    ''' Coordinates are Double and start at zero.
    ''' </summary>
    Public pt1y As Double
    ''' <summary>
    ''' Heights are kept as text, so callers must parse them.
    ''' </summary>
    Public UpHeight1 As String
    ''' <summary>
    ''' 第二吊点UpHeight
    ''' </summary>
    ''' <remarks></remarks>
    Public pt2x As Double
    Public pt2y As Double
    Public UpHeight2 As String
    ''' <summary>
    ''' DownHeight
    ''' </summary>
    ''' <remarks></remarks>
    Public DownHeight As String

    ''' <summary>
    ''' 是否正确
    ''' </summary>
    ''' <remarks></remarks>
    Public IsProper As Integer

    ''' <summary>
    ''' Also text, like the other height fields.
    ''' </summary>
    Public zcHeight As String
End Class
