''' <summary>
''' Plain data holder: an Integer pid and six public Double fields, with no behavior.
''' </summary>
Public Class lay_tipBoard_param
    Public pid As Integer
    ''' <summary>
    ''' x1
    ''' </summary>
    ''' <remarks></remarks>
    Public x1 As Double
    Public y1 As Double
    Public x2 As Double
    Public y2 As Double
    Public angle As Double
    Public height As Double
End Class
