' Shows an optional prompt (by default, that the view is not a plan view), then opens
' SelectFloorForm modally and disposes it once closed.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Namespace NewUserControlProjectGongJinag
Partial Public Class PromptWindow
    Public Shared Sub SelectFloor(ByVal uiapp As UIApplication, Optional ByVal str As String = "当前视图为非平面视图，请在平面视图中使用此功能。")
        If str <> "" Then
            MsgBox(str, , "提示")
        End If

        Dim fm As New SelectFloorForm
        fm.init(uiapp)
        fm.ShowDialog()
        fm.Dispose()
    End Sub
End Class
End Namespace
