' Revit command that checks the license lock, fills PubModule and keeps running while the modeless
' WYSBFrm is open. It calls the form's OperationElement over and over until the form sets IsStop.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class AZWYClass
    Implements IExternalCommand

    Dim _exEvent As ExternalEvent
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

        Dim wysbForm = New WYSBFrm(uiapp)
        wysbForm.Show()
        wysbForm.TopMost = True
        ' Execute does not return while IsStop is False, which keeps the command active for each
        ' OperationElement call. Exceptions are not caught, so one thrown there ends the loop and
        ' the command.
        While wysbForm.IsStop = False
            wysbForm.OperationElement()
        End While


        Return Result.Succeeded


    End Function

End Class
