''' <summary>
''' 回路信息模型
''' </summary>
Public Class LoopInfoMode
    ''' <summary>
    ''' Pid starts at zero, and neither constructor sets it, so callers must assign it themselves.
    ''' </summary>
    Public Property Pid As Integer = 0
    Public Property SpecialityName As String = ""
    Public Property SystemType As String = ""
    Public Property LoopName As String = ""
    Public Property SysId As String = ""

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The loopId argument is stored in SysId, not in a property named after loops.
    ''' </summary>
    Public Sub New(ByVal speName As String, ByVal sysType As String, ByVal sysLoopName As String, ByVal loopId As String)
        SpecialityName = speName
        SystemType = sysType
        LoopName = sysLoopName
        SysId = loopId
    End Sub
End Class
