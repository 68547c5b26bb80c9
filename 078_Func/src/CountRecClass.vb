''' <summary>
''' Holds one record as public mutable fields with no methods or checks; callers set and read each
''' field directly.
''' </summary>
Public Class CountRecClass
    Public pid As Integer
    Public floorfrom As Integer
    Public floorto As Integer
    Public papername As String
    Public cptclass As String
    Public fno As Integer
    Public fid As Integer
    Public name As String
    Public position As String
    Public formula As String
    Public result As Single
    Public pfid As Integer
    Public orderid As Integer
End Class
