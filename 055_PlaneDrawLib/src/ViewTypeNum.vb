''' <summary>
''' Named integer codes for the two view types, PartView and AllView.
''' </summary>
Public Class ViewTypeNum
    Public Const PartView As Integer = 1
    Public Const AllView As Integer = 2
End Class
