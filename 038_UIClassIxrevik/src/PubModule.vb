''' <summary>
''' The add-in start's state, written from its callers (RibbonAddClass): where the current project's data lies
''' (SysPath, SysName: its folder and its name without extension), and, during Save As, where it lay before
''' (DbPath, DbName).
''' </summary>
Public Module PubModule
    Public SysPath As String = ""
    Public SysName As String = ""
    Public DbPath As String = ""
    Public DbName As String = ""
End Module
