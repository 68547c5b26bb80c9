''' <summary>
''' Bundles a GraphicsPath with the UD, LR and Angle line arrays and a Length array of arcs.
''' </summary>
Public Structure AxesArea
    Public AxesType As Integer  '类型---1.开被夹区 2.闭被夹区
    Public path As System.Drawing.Drawing2D.GraphicsPath

    Public UD() As AxesLineType
    Public LR() As AxesLineType
    Public Angle() As AxesLineType
    Public Length() As AxesArcType

End Structure
