''' <summary>
''' Holds three command-name strings as constants for callers to reuse.
''' </summary>
Public Class MxPredefinedCommand
    Public Const GridEdit As String = "GridEdit"
    Public Const NoneCommandSelect As String = "IntelliSel"
    Public Const DoCustomCommand As String = "MXOCXSYS_ImpMxDrawXCommand"

End Class
