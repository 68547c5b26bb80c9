' RegexLib.Init: the library's start, which the add-in runs with its system folder (031 PubModule, 009 TestDocument);
' written from those callers.
Public Class Init
    ''' <summary>Keeps the system folder that the per-setting rules are kept under (see RegexClass.Verify).</summary>
    Public Sub Init(ByVal sysPath As String)
        RegexClass.SysPath = sysPath
    End Sub
End Class
