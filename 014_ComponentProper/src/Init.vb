''' <summary>
''' Assigns a Revit document, and optionally a path, to shared PubModule fields; the one-argument
''' overload leaves SysPath unchanged.
''' </summary>
Public Class Init
    Sub ao(Path As String, docu As Autodesk.Revit.DB.Document)
        PubModule.SysPath = Path
        PubModule.doc = docu
    End Sub
    Sub ao(docu As Autodesk.Revit.DB.Document)
        PubModule.doc = docu
    End Sub
End Class
