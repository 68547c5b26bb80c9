Imports Autodesk.Revit.DB

''' <summary>
''' 初始化: what the add-in's start (038 RibbonAddClass.DbConnection) calls when a project is opened or made: the
''' library starts on that document (its cached floor levels are those of the document before it, so they go).
''' </summary>
Public Class InitClass
    Public Sub init(ByVal path As String, ByVal doc As Document)
        RevitDBOClass.Init(doc)
    End Sub
End Class
