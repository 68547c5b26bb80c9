''' <summary>
''' The part's shared state, as FirstRportClass reads it (the module is not in the tree): the Revit
''' document the report belongs to, set by whoever opens the report.
''' </summary>
Public Module PubModule
    Public m_doc As Autodesk.Revit.DB.Document
End Module
