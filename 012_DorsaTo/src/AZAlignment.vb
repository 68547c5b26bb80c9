' Revit command that checks the license lock, copies the active application and document into
' PubModule, then opens the AligFrm window modelessly. The window is given an ExternalEvent built
' around an ExecuteEventLevelAlig handler. Execute returns as soon as the form is shown, so the
' event handed to the form is what lets its later actions be raised back into Revit.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports PeltaTia

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class AZAlignment
    Implements IExternalCommand

    Dim _exEvent As ExternalEvent
    Dim m_application As Autodesk.Revit.ApplicationServices.Application
    Dim m_document As Document

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Item1 of the lock check's tuple decides whether the command may run. False shows the
        ' prompt and returns Failed before any document is touched.
        Dim lockResult = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.RevitGJ)
        If lockResult.Item1 = False Then

            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        PubModule.m_app = commandData.Application.Application
        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document

        Dim uiapp As UIApplication = commandData.Application
        m_application = uiapp.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        m_document = uidoc.Document

        Dim exEvents = New ExecuteEventLevelAlig()
        _exEvent = ExternalEvent.Create(exEvents)

        Dim aligForm As AligFrm = New AligFrm()
        ' The new form is initialised, wired and shown only when CommonClass.IsFromOpen reports
        ' False for it. Otherwise this instance is left unshown.
        If CommonClass.IsFromOpen(aligForm) = False Then
            aligForm.AligFrmInit(uiapp)
            aligForm.eventHandler = _exEvent
            aligForm.Show()
            aligForm.TopMost = True
        End If

        Return Result.Succeeded
    End Function

End Class
