''' <summary>
''' Position and angles are Double; this class fixes no units.
''' </summary>
Public Class lay_pole_Param
    Public pid As Integer
    Public ptX As Double '坐标X
    Public ptY As Double '坐标Y
    Public rotate As Double '仰角
    Public JxAng As Double '进线偏角
End Class
