' Project-wide shared fields for the program path and a Revit document; both start as Nothing.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.ApplicationServices

Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel


Module PubModule
Public SysPath As String = Nothing '程序的路径
Public g_doc As Autodesk.Revit.DB.Document = Nothing
End Module
