Namespace NewUserControlProjectGongJinag
''' <summary>
''' The part's shared state, written from its callers: the category ids (BuiltInCategory values) whose types the
''' classification lists for the civil-works (TJElem) and home-decoration (JZElem, funName "家装") projects, which
''' 017's CheckClassNameFrm fills, and the add-in folder that the configuration is read from.
''' </summary>
Public Module PubModule
    Public TJElem As New List(Of Integer)
    Public JZElem As New List(Of Integer)
    ''' <summary>
    ''' The folder of this library, ending in a path separator.
    ''' </summary>
    Public SysPath As String = System.IO.Path.GetDirectoryName(GetType(PubModule).Assembly.Location) & "\"
End Module
End Namespace
