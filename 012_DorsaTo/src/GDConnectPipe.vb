' Revit command that checks the license lock, fills PubModule and shows GDConnectFrm on top. It
' then stays inside Execute, calling the form's OperationElement repeatedly until the form sets
' isClose.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class GDConnectPipe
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

        Dim createPipe As GDConnectFrm = New GDConnectFrm(uiapp)
        createPipe.Show()
        createPipe.BringToFront()
        createPipe.TopMost = True
        ' isClose is reset before the loop so the loop runs at least once. An exception from one
        ' OperationElement call is caught and dropped, and the next call follows, so only isClose
        ' ends the command.
        createPipe.isClose = False
        While createPipe.isClose = False
            Try
                createPipe.OperationElement()
            Catch ex As Exception

            End Try

        End While


        Return Result.Succeeded
    End Function

End Class
