' Keeps the active Revit document, its application, a system path and the external command data in
' module-wide state for the rest of the add-in. InitRebarFunc fills the document, application and
' path and then runs RevitCommandManager.Init. Command data is set separately through
' InitRebarFuncCommandData, so each property returns Nothing until its initialiser has run.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLib

Public Module PubModule

    Public IsWriteFile As Boolean = True
    Public Property SysPath As String
    Private _doc As Document
    Public _app As Application
    Private _CommandData1 As ExternalCommandData

    Public ReadOnly Property m_doc As Document
        Get
            Return _doc
        End Get
    End Property

    Public ReadOnly Property m_app As Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property CommandData1 As ExternalCommandData
        Get
            Return _CommandData1
        End Get
    End Property

    Public Sub InitRebarFunc(doc As Document, Path As String)
        SysPath = Path
        _doc = doc
        ' Taken from the document, so m_app and m_doc refer to the same session.
        _app = doc.Application
        RevitCommandManager.Init()
    End Sub

    Public Sub InitRebarFuncCommandData(cmd As ExternalCommandData)
        _CommandData1 = cmd
    End Sub
End Module
