' Module-level fields hold shared state for the whole program: the active Revit document and
' application, command data, paths and collections.
Imports RevitLibIxreVik
Imports RevitGeometryLib.hdRevitApplication
Public Module PubModule
    Public m_isSinglePublish As Boolean = False
    Public m_doc As Autodesk.Revit.DB.Document
    Public m_app As Autodesk.Revit.ApplicationServices.Application
    Public DXFFile As String
    Public CADpaperid As Integer = -101
    Public ProjectPath As String = ""
    Public sysPath As String = ""
    Public dx As Double
    Public dy As Double
    Public tipmsgcol As Microsoft.VisualBasic.Collection = Nothing
    Public commandData As Autodesk.Revit.UI.ExternalCommandData = Nothing

    ''' <summary>
    ''' Created up front, unlike tipmsgcol, which stays Nothing until assigned.
    ''' </summary>
    Public m_CacheCol As New Microsoft.VisualBasic.Collection
End Module
