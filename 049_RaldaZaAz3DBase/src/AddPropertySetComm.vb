''' <summary>
''' Shared static state for adding property sets, readable from anywhere in the program.
''' </summary>
Public Class AddPropertySetComm
    Public Shared IsOpenStart As Boolean = False '用于是否开启任务编辑按钮
    Public Shared AddParamType As ParamType = Nothing
End Class
