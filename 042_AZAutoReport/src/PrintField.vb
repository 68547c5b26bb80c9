''' <summary>
''' Holds a print field's title and layout defaults: width 100, left-aligned, vertically centred, no
''' wrapping, plus an actual height.
''' </summary>
Public Class PrintField
    Public Alignment As StringAlignment = StringAlignment.Near
    Public LineAlignment As StringAlignment = StringAlignment.Center
    Public width As Single = 100
    Public title As String
    Public AutoWrap As Boolean = False
    Public actualHeight As Single
End Class
