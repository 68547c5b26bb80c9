' Revit command that opens CreateHighwayAllFamilyForm for the active document with a non-empty
' third Init argument, shown modelessly and owned by the Revit main window. Execute caches the
' command data, application and document first and returns Succeeded as soon as the window is
' shown, while the form is still open.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RebarLib
Imports RevitLib
Imports RevitGeometryLib

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)> _
Public Class GentleLinesClass
    Implements IExternalCommand
    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim form As New CreateHighwayAllFamilyForm
        form.Text = "选线布置族"
        ' The non-empty third argument is the only difference from CreateHighwayAllFamilyClass,
        ' which passes an empty string here.
        form.Init(m_activeDoc, "", "选线")
        Dim iptr As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        form.Show(System.Windows.Forms.Control.FromHandle(iptr))
        Return Result.Succeeded
    End Function


End Class
