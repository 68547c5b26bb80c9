' Revit command that opens the bill and quota editor form after the worksharing check and project
' initialisation. The form gets two values that initialisation prepared: the project document
' manager, cast to ProjectDocument, and the 3D XML configuration. It is shown modelessly only when
' IsFromOpen reports False.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports AZCommInit
Imports SqlDB
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.Az3D.Base
Imports PeltaTia

<Transaction(TransactionMode.Manual),
 Journaling(JournalingMode.UsingCommandData),
 Regeneration(RegenerationOption.Manual)>
Public Class QDRuleSettings_YJ
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_doc = commandData.Application.ActiveUIDocument.Document
        ' Workshared documents are rejected with a message and a Failed result before any
        ' initialisation runs.
        If m_doc.IsWorkshared Then
            message = "当前文档属于工作集文档，不能使用此功能"
            Return Result.Failed
        End If
        ''判断是否初始化,如果没有初始化,则执行一些初始化任务
        If Not CommInit.InitIncludeFuncAndProperty(commandData, New ElteNex.Init()) Then
            Return Result.Succeeded
        End If

        Dim Dlg As New ElteNex.BillQuotaEditorFrm
        ' CType on a reference type throws InvalidCastException if the manager is not a
        ' ProjectDocument, and nothing here catches it.
        Dlg.ProjectDocumentManager = CType(CommInit.ProjectDocment3DManager, ProjectDocument)
        Dlg.AzXmlConfig3DObj = CommInit.AzXmlConfig3D()
        If CommonClass.IsFromOpen(Dlg) = False Then

            Call Dlg.Show(New WindowsHandler)
        End If
        Return Result.Succeeded
    End Function
    Private Function GetDB(ByVal projerDb As SdfDB) As DbClass
        Dim dbAddress As String = projerDb.DataSourcePath
        Dim m_db As New DbClass
        m_db.DbLogin(dbAddress, "sdf")
        Return m_db
    End Function


End Class
