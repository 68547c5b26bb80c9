' Shows an optional prompt (by default, that components are unclassified), then opens a MainForm
' loaded from doc modelessly, returning immediately.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Namespace NewUserControlProjectGongJinag
Partial Public Class PromptWindow
    Public Shared Sub ComponentTip(ByVal doc As Document, Optional ByVal str As String = "构件未分类，请先进行构件分类。")
        If str <> "" Then
            MsgBox(str, , "提示")
        End If


        Dim examine As New MainForm
        examine.InitData(doc)
        examine.Show()

    End Sub
End Class
End Namespace
