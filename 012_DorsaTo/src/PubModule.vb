' Holds application-wide fields and derives the active UI document and its document from m_app.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Public Module PubModule
    Public m_SysPath As String = ""

    '定义全局变量
    Public m_doc As Document = Nothing
    Public m_commandData As ExternalCommandData = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application = Nothing

    ''' <summary>The document the user works in (净高分析报告 shows a double-clicked row there).</summary>
    Public ReadOnly Property CurUIDoc As UIDocument
        Get
            ' A new UIApplication wraps m_app on each read, so m_app must be assigned before
            ' CurUIDoc or CurDoc is used; the result follows whichever document is active at that
            ' moment.
            Return New UIApplication(m_app).ActiveUIDocument
        End Get
    End Property

    Public ReadOnly Property CurDoc As Document
        Get
            Return CurUIDoc.Document
        End Get
    End Property

End Module
