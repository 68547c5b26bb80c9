' Module-wide fields shared by all classes: Revit documents, database connections, system path.
Imports RaldaZa.Az3D.Base

Module PubModule
    Public db As SqlDB.DbClass
    Public m_uidoc As Autodesk.Revit.UI.UIDocument
    Public m_doc As Autodesk.Revit.DB.Document
    Public g_db As SqlDB.DbClass
    Public g_projerDb As SdfDB
    Public sysPath As String = ""
End Module
