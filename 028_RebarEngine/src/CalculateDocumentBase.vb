' RebarEngine.CalculateDocumentBase and ProjectFileInfo: the rebar engine's project document, which PubModule.CalDoc
' holds, and the file facts it is made with; absent from the tree, written from their callers (031 PubModule,
' 027 CalculateDocument, 009 TestDocument, the settings pages of 026 and the reports of 032), with only the members
' that the built callers use. The engine parts of the document (its managers, CalBase factories) stay with the
' engine that the tree lacks.

''' <summary>
''' 工程文件信息: the program's system folder (SysPath, ending in "\"; the GjConfig settings files and the default
''' database lie under it) and the project file (PrjectPathName, its full path; PrjectName, its file name). An unsaved
''' project has an empty path.
''' </summary>
Public Class ProjectFileInfo
    Public ReadOnly Property SysPath As String
    Public ReadOnly Property PrjectPathName As String
    Public ReadOnly Property PrjectName As String

    Private Sub New(sysPath As String, prjectPathName As String)
        Me.SysPath = If(sysPath, "")
        Me.PrjectPathName = If(prjectPathName, "")
        Me.PrjectName = Me.PrjectPathName.Substring(Me.PrjectPathName.LastIndexOfAny({"\"c, "/"c}) + 1)
    End Sub

    Public Shared Function Create(sysPath As String, prjectPathName As String) As ProjectFileInfo
        Return New ProjectFileInfo(sysPath, prjectPathName)
    End Function
End Class

''' <summary>
''' 计算文档: the document of the open project, made by the host part (027 CalculateDocument) and handed to the
''' engine by InitRebarEngine.
''' </summary>
Public MustInherit Class CalculateDocumentBase
    Public ReadOnly Property PrjFileInfo As ProjectFileInfo

    Protected Sub New(pPrjFileInfo As ProjectFileInfo)
        PrjFileInfo = pPrjFileInfo
    End Sub

    ''' <summary>The program's system folder, ending in "\".</summary>
    Public ReadOnly Property SysPath As String
        Get
            Return PrjFileInfo.SysPath
        End Get
    End Property
End Class
