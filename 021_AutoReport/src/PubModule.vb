' The shared state of the report windows of this part (ChaKanReportForm, AutoColumnReportForm): the active Revit
' document and view that their double-click centres on, the program's folder, and the caption of their Revit dialogs.
' The part's own module is not in the tree; written from its callers. Whoever opens a window sets the document.
Public Module PubModule
    Public m_uidoc As Autodesk.Revit.UI.UIDocument
    Public m_doc As Autodesk.Revit.DB.Document

    ''' <summary>The program's folder with a closing "\" (030's Module1.SysPath, which the report libraries read too).</summary>
    Public ReadOnly Property SysPath As String
        Get
            Return RevitLibIxreVik.Module1.SysPath
        End Get
    End Property

    ''' <summary>The caption of the Revit dialogs (TaskDialog): the program's name, which is not in the tree (empty).</summary>
    Public ReadOnly Nortetro As String = String.Empty
End Module
