' Revit command that sets a window title, initialises CreateMetroForm with the active document and
' a category string, and shows it modelessly with the Revit process main window as owner. Execute
' keeps the command data, application and document in fields and returns Succeeded at once,
' leaving the user to work in the open window after the command has ended.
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
Public Class CreateRoadLampClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim form As New CreateMetroForm
        form.Text = "布置路灯"
        ' This category string and the title are the only values that differ from the other
        ' CreateMetroForm commands.
        form.Init(m_activeDoc, "路灯")
        Dim iptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        form.Show(System.Windows.Forms.Control.FromHandle(iptr))
        Return Result.Succeeded
    End Function


End Class
