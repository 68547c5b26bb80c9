Namespace NewUserControlProjectGongJinag
''' <summary>
''' 初始化: what the add-in's start (038 RibbonAddClass.DbConnection) calls: the add-in folder that this part reads its
''' configuration from.
''' </summary>
Public Class InitClass
    ''' <param name="path">the add-in folder, ending in a path separator</param>
    Public Sub Init(ByVal path As String)
        PubModule.SysPath = path
    End Sub
End Class
End Namespace
