' Opens a ViewRangeForm modelessly, so the call returns at once; the form's document comes from
' the active UI document, with doc only used to build the UIApplication.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Namespace NewUserControlProjectGongJinag
Partial Public Class PromptWindow
    Public Shared Sub ViewCutting(ByVal doc As Document, Optional ByVal str As String = "现浇板")
        Dim fm As New ViewRangeForm
        Dim uiapp As New UIApplication(doc.Application)
        fm.str = str
        fm.uiapp = uiapp
        fm.m_doc = uiapp.ActiveUIDocument.Document
        fm.Init(uiapp, False)
        fm.Show()
    End Sub
End Class
End Namespace
