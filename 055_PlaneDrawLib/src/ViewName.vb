''' <summary>
''' Holds the Chinese display names used for drawing view types, one public string field per type.
''' </summary>
Public Class ViewName
    Public ColWall As String = "柱墙图"
    Public All As String = "全部"
    Public Beam As String = "梁图"
    Public Ban As String = "板图"
    Public Building As String = "门窗图"
    Public Foundation As String = "独立基础图"
    Public FoundationBeam As String = "基础梁图"
    Public BottomBan As String = "底板图"
End Class
