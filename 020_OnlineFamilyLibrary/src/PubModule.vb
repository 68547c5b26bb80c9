''' <summary>
''' 在线族库在本机的文件夹。DirectoryRoot: 族库中下载的族文件和预览图, 按分类路径分子文件夹;
''' MyDirectoryRoot: 个人中心的预览图(上传时生成的和下载的)。都在本程序集旁的 OnlineFamilyLibrary 文件夹下。
''' </summary>
Public Module PubModule
    Public ReadOnly DirectoryRoot As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(PubModule).Assembly.Location), "OnlineFamilyLibrary")

    Public ReadOnly MyDirectoryRoot As String = IO.Path.Combine(DirectoryRoot, "My")
End Module
