' Revit command that opens CreateRailGdForm for the active document, initialised with a category
' string, and shows it modelessly with the Revit main window looked up as owner. The manual
' transaction attribute means this command opens no transaction of its own, and Execute returns
' Succeeded as soon as the window is shown, before the user does anything in it.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports BaseControlLib
Imports DevControlEx
Imports RebarLib
Imports RevitLib
Imports RevitGeometryLib
Imports DA = RebarLib.DataAnalysis
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class CreateRailDzClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        '创建form
        Dim form As New CreateRailGdForm
        form.Text = "布置道砟"
        ' The same form class is opened by other commands with different strings; here only the
        ' title and this argument differ.
        form.Init(m_activeDoc, "道砟")
        Dim iptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        form.Show(System.Windows.Forms.Control.FromHandle(iptr))
        Return Result.Succeeded
    End Function

End Class
