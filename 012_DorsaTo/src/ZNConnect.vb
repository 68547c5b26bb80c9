' Revit command that checks the license lock, fills PubModule and shows NoopsycheFrm on top. It
' then stays in Execute, invoking the form's OperationElement again and again until the form sets
' IsStop.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms
Imports Autodesk.Revit.ApplicationServices

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class ZNConnect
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

        Dim noopsycheForm = New NoopsycheFrm(uiapp)
        noopsycheForm.Show()
        noopsycheForm.BringToFront()
        noopsycheForm.TopMost = True
        ' Clearing IsStop guarantees at least one OperationElement call. Every exception inside
        ' the loop is swallowed, so the command ends only when the form sets IsStop to True.
        noopsycheForm.IsStop = False
        While noopsycheForm.IsStop = False
            Try
                noopsycheForm.OperationElement()
            Catch ex As Exception

            End Try

        End While

        Return Result.Succeeded
    End Function


End Class
