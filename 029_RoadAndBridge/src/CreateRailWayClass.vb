' Revit command that opens a modeless CreateMetroForm on the active document with its own title
' and category string. Execute first stores the command data, application and document in fields,
' then looks up the owner window from the Revit process main window handle and returns Succeeded
' without waiting for the form to close.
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
Public Class CreateRailWayClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim form As New CreateMetroForm
        form.Text = "布置轨枕"
        ' This category string and the title are what distinguish this command from the other
        ' commands that show CreateMetroForm.
        form.Init(m_activeDoc, "轨枕")
        Dim iptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        form.Show(System.Windows.Forms.Control.FromHandle(iptr))
        Return Result.Succeeded
    End Function

End Class
