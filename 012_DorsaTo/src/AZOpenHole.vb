' Revit command that checks the license lock, stores the application and document in PubModule and
' opens OpenFrm modelessly, kept on top. The form receives an ExternalEvent wrapping an
' ExecuteEventOpenHole handler. Execute returns immediately, so the form's later requests can be
' raised through that event.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices

<Transaction(TransactionMode.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
<Regeneration(RegenerationOption.Manual)>
Public Class AZOpenHole
    Implements IExternalCommand
    Dim m_application As Autodesk.Revit.ApplicationServices.Application
    Dim m_document As Document

    Dim _exEvent As ExternalEvent
    ''' <summary>
    ''' 外部命令
    ''' </summary>
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim lockResult = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.RevitGJ)
        If lockResult.Item1 = False Then

            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If
        Dim uiapp As UIApplication = commandData.Application
        PubModule.m_app = uiapp.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        PubModule.m_doc = uidoc.Document


        Dim exEvents = New ExecuteEventOpenHole()
        _exEvent = ExternalEvent.Create(exEvents)

        Dim mFrmMark As OpenFrm = New OpenFrm(uiapp)
        ' The event is created anew on each run and given to the new form, so each OpenFrm
        ' instance holds its own event.
        mFrmMark._exEvent = _exEvent
        mFrmMark.Show()
        mFrmMark.TopMost = True

        Return Result.Succeeded
    End Function


End Class
