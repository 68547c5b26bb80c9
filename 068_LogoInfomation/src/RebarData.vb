Imports Autodesk.Revit.DB

Public Class RebarData
    '一数据
    Public OriginalLengh As Double = 0
    Public zj As String = "" 'judge 单个
    Public ys As String = ""
    Public gs As String = ""
    Public TotalLen As Double = 0
    Public RebarType As String = "" 'Type example 通长筋 板筋
    Public lb As String = "" '类别 箍筋 通长筋 板筋 附加筋
    Public fatherName As String = ""
    Public tagName As String = ""
    ''' <summary>
    ''' Starts as an empty string, not Nothing, until a host is assigned.
    ''' </summary>
    Public host As String = "" '横向钢筋的主筋 纵向钢筋的箍筋 没有就是null因为有些横向钢筋是单独的没箍筋
    '3D
    Public RebarIdList As New List(Of ElementId)
    Public Rebarnumber As String = ""
    Public Rebarnote As String = ""
    ''' <summary>
    ''' Fields keep their declared defaults, and RebarIdList starts as an empty list.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
