''' <summary>
''' 虚梁规则数据
''' </summary>
Public Class BeamCTRuleData
    '是否启用
    Public bCheck As Boolean = False
    '最小开洞周长
    Public OpeningMin As Integer = 0
    '最大开洞周长
    Public OpeningMax As Integer = 100
    '单位MM
    Public B As Integer = -1
    '单位MM
    Public H As Integer = -1
    '单位MM，开洞区域距离MEP穿板的距离
    Public DTL As Integer = 100
    '族
    Public BeamFamily As Autodesk.Revit.DB.Family = Nothing
    '配筋类型
    Public pjType As String = "矩形配筋"
    '梁上方配筋
    Public gjUp As String = "2C20"
    '梁下方配筋
    Public gjDown As String = "2C22"
    '腹筋  
    Public fbGj As String = "A10@100"
    '箍筋
    Public guJ As String = "A8@100"
    Public gjType As String = "2"

End Class
