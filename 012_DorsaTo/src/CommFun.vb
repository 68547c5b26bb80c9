' Shared helpers that resolve the Revit version number and the version-specific RFA folder next to
' the add-in assembly. The version falls back to 2016 until a command has set PubModule.m_app.
Imports System.Reflection
Imports PeltaTia

Public Class CommFun

    Public Shared Function GetRevitNumber() As String
        Dim sRevitNum As String = "2016"
        If PubModule.m_app Is Nothing = False Then
            sRevitNum = PubModule.m_app.VersionNumber
        End If
        Return sRevitNum
    End Function

    ''' <summary>
    ''' 获取族文件路径
    ''' </summary>
    Public Shared Function GetFamilyFilePath(Optional filePath As String = "") As String
        ' Example: with version 2016 and filePath "a.rfa", the result is <assembly
        ' folder>\RFA\2016\a.rfa. An empty filePath yields the version folder itself.
        Dim configPath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location), "RFA", GetRevitNumber(), filePath)
        Return configPath
    End Function

End Class
