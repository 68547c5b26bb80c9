' Revit command that initialises CreateMetroForm with the active document and a category string
' and shows it modelessly, with the owner looked up from the Revit process main window handle.
' Execute stores the command data, application and document in fields before building the form,
' and it reports Succeeded as soon as the window appears, without waiting.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib
Imports DevControlEx
Imports RebarLib
Imports RevitLib
Imports RevitGeometryLib
Imports DA = RebarLib.DataAnalysis

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class CreateTelegraphClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim form As New CreateMetroForm
        form.Text = "布置接触网"
        ' The title and this category string are the only changes from the other commands that
        ' open CreateMetroForm.
        form.Init(m_activeDoc, "接触网")
        Dim iptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        form.Show(System.Windows.Forms.Control.FromHandle(iptr))
        Return Result.Succeeded
    End Function

End Class
