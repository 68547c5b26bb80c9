''' <summary>
''' 初始化: the program's MxDraw drawing library, which the tree lacks; written from the add-in start's call (038
''' RibbonAddClass.DbConnection, with the add-in's file), with that member only. It keeps the add-in folder, where the
''' library's files lie.
''' </summary>
Public Class InitClass
    ''' <summary>The add-in folder, ending in a path separator.</summary>
    Public Shared SysPath As String = ""

    ''' <param name="path">the add-in's file (UIClassIxrevik.dll) or folder</param>
    Public Sub Init(ByVal path As String)
        If IO.File.Exists(path) Then path = IO.Path.GetDirectoryName(path)
        SysPath = path.TrimEnd("\"c, "/"c) & "\"
    End Sub
End Class
