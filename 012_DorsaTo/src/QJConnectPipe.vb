' Revit command that checks the license lock and fills PubModule. If IsFromOpen reports
' QJConnectFrm is not already open, it shows the form with a PeltaTia.WindowsHandler owner. It
' then loops on the form's OperationElement until isClose becomes True.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms
Imports PeltaTia
Imports Autodesk.Revit.ApplicationServices

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class QJConnectPipe
    Implements IExternalCommand
    Dim m_application As Autodesk.Revit.ApplicationServices.Application
    Dim m_document As Document

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim lockResult = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.RevitGJ)
        If lockResult.Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        Dim uiapp As UIApplication = commandData.Application
        m_application = uiapp.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        m_document = uidoc.Document

        PubModule.m_app = commandData.Application.Application
        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document

        Dim qjfrm As QJConnectFrm = New QJConnectFrm(uiapp)
        If CommonClass.IsFromOpen(qjfrm) = False Then
            qjfrm.Show(New WindowsHandler())
        End If
        qjfrm.BringToFront()

        ' Resetting isClose makes the loop run at least once. Exceptions from OperationElement are
        ' swallowed, so a failed operation does not end the command; only isClose does.
        qjfrm.isClose = False
        While qjfrm.isClose = False
            Try
                qjfrm.OperationElement()
            Catch ex As Exception

            End Try

        End While


        Return Result.Succeeded
    End Function

End Class
