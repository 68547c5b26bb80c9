' Revit command that opens PipeTagCreateFrm modelessly, owned by a PeltaTia.WindowsHandler, and
' returns Succeeded at once without waiting for the form.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class PipeCreateTaCmd
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, _
     ByRef message As String, _
     ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim id As RevitCommandId = RevitCommandId.LookupPostableCommandId(PostableCommand.Pipe)

        Dim doc As Document = commandData.Application.ActiveUIDocument.Document

        '添加管标注
        Dim createPipe As New PipeTagCreateFrm
        ' The owner is Revit's main window.
        createPipe.Show(New PeltaTia.WindowsHandler())
        ' Succeeded is reported while the form may still be open, so nothing the form does later
        ' affects this command's result.
        Return Result.Succeeded
    End Function

End Class
