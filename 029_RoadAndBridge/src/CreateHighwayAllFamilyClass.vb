' Revit external command that opens CreateHighwayAllFamilyForm for the active document and returns
' straight away. Execute stores the command data, application and document in fields, initialises
' the form with the document and two empty strings, then shows it with the Revit process main
' window looked up as its owner.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RebarLib
Imports RevitLib
Imports RevitGeometryLib

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class CreateHighwayAllFamilyClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim form As New CreateHighwayAllFamilyForm
        form.Text = "布置公路族"
        form.Init(m_activeDoc, "", "")
        Dim iptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        ' Show is modeless, so Result.Succeeded is returned while the window is still open and the
        ' command does nothing after this.
        form.Show(System.Windows.Forms.Control.FromHandle(iptr))
        Return Result.Succeeded
    End Function


End Class
