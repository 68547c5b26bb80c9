' Holds the Revit command data and document as shared module-level fields, Nothing until assigned.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Public Module PublicModule
    Public commandData As ExternalCommandData    '内部传递数据
    Public doc As Document
End Module
