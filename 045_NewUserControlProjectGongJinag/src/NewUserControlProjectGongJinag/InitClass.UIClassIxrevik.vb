Namespace NewUserControlProjectGongJinag
''' <summary>
''' 初始化: what the add-in's start (038 RibbonAddClass.DbConnection) calls: the add-in folder that this part reads its
''' configuration from, and a fresh read of the component groups and classes from the project database it connects.
''' </summary>
Public Class InitClass
    ''' <param name="path">the add-in folder, ending in a path separator</param>
    Public Sub Init(ByVal path As String)
        PubModule.SysPath = path
        PubModule.m_ClassData.Clear()
    End Sub
End Class
End Namespace
