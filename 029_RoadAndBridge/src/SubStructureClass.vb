' Revit command that opens SubstructureForm modelessly for the active document, handing it the
' document through the form's doc field before showing it with the Revit process main window
' looked up as owner.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class SubStructureClass
    Implements IExternalCommand
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uidoc As UIDocument = commandData.Application.ActiveUIDocument
        Dim doc As Document = uidoc.Document

        '创建form
        Dim form As New SubstructureForm
        form.doc = doc
        Dim iptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        ' Show returns at once, so Succeeded is reported while the form is still open.
        form.Show(System.Windows.Forms.Control.FromHandle(iptr))

        Return Result.Succeeded
    End Function


End Class
