' Opens a modal DeleteElemForm bound to the active document, so the user can work on its elements
' while Revit waits. The command changes nothing itself.
Imports Autodesk.Revit

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports ComponentFunctionLib
Imports RevitLibIxreVik

<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class DeleteInvalidData
    Implements Autodesk.Revit.UI.IExternalCommand

    Dim m_revit As Autodesk.Revit.UI.ExternalCommandData = Nothing
    Dim m_app As Autodesk.Revit.ApplicationServices.Application
    Dim m_activeDoc As Autodesk.Revit.DB.Document
    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, _
    ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) _
    As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        m_revit = commandData

        m_app = commandData.Application.Application '得到application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim form As New DeleteElemForm()
        form.doc = m_activeDoc
        ' ShowDialog blocks until the form closes. Succeeded is returned whatever the form did, so
        ' Revit never sees a cancel or failure from this command.
        form.ShowDialog()

        Return Autodesk.Revit.UI.Result.Succeeded
    End Function

End Class
