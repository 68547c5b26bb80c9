' Runs a Revit command that opens the property-compare dockable pane. It stores the application
' and document in shared fields and initializes the environment without a system database. It
' reads the selection, with any errors ignored. It then looks up the pane by the id returned for
' PropertyCompareFrm and shows it. An empty selection does not stop the command, and it returns
' Succeeded once the pane is shown.
Imports System.Runtime.Serialization.Formatters
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports NPOI.XWPF.UserModel
Imports NPOI.OpenXmlFormats.Wordprocessing
Imports NPOI.Util


<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData), TransactionAttribute(TransactionMode.Manual), RegenerationAttribute(RegenerationOption.Manual)>
Public Class AZPropertyInfoDockable
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim uidoc As UIApplication = commandData.Application
        Dim app As Autodesk.Revit.ApplicationServices.Application = commandData.Application.Application
        Dim doc As Autodesk.Revit.DB.Document = commandData.Application.ActiveUIDocument.Document
        Dim selElem As Element = Nothing
        Dim selElems As New List(Of Element)
        m_app = commandData.Application.Application
        m_doc = commandData.Application.ActiveUIDocument.Document
        '初始化环境 
        Dim showStr As String = ""
        ' Unlike the other property commands, Nothing is passed where they pass g_SysDb.
        If AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, showStr, m_SysPath, g_db, Nothing) = False Then
            Return Result.Failed
        End If

        Try
            selElems = RevitLib.RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)

        Catch ex As Exception
        End Try

        ' DockablePaneId wraps a Guid, so the helper has to return the same Guid that was used
        ' when the pane was registered with Revit.
        Dim dwPts As Autodesk.Revit.UI.DockablePaneId = New Autodesk.Revit.UI.DockablePaneId(PeltaTia.RevitDockablePaneId.GetRevitDockablePaneId(PeltaTia.RevitDockablePaneEnum.PropertyCompareFrm))


        ' Revit only returns panes that were registered earlier, so this lookup depends on that
        ' registration having already happened.
        Dim dpSle As Autodesk.Revit.UI.DockablePane = uidoc.GetDockablePane(dwPts)

        ' The command only makes the pane visible. The pane's own content decides what it shows.
        dpSle.Show()

        Return Result.Succeeded
    End Function


End Class
