' Revit command that checks the license lock, stores the application and document in PubModule and
' shows the modal DrawForm. A view that is not a ViewPlan first requires FloorForm. If FloorForm
' closes with IsOpenBtn False, the command ends as Succeeded without drawing anything.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.Math
Imports PeltaTia
Imports Autodesk.Revit.ApplicationServices

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class AZDrawStandPipe
    Implements IExternalCommand
    Dim m_application As Autodesk.Revit.ApplicationServices.Application
    Dim m_document As Document

    Dim _exEvent As ExternalEvent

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

        ' FloorForm is shown only from non-plan views. From a plan view the command goes straight
        ' to DrawForm.
        If TypeOf uidoc.ActiveView Is ViewPlan = False Then
            Dim flrfoem As FloorForm = New FloorForm(uiapp)
            flrfoem.ShowDialog()
            If flrfoem.IsOpenBtn = False Then
                Return Result.Succeeded
            End If
        End If

        Dim drawingstandboiler As DrawForm = New DrawForm(uiapp)
        ' Because DrawForm is modal, Execute stays inside the command until the user closes it,
        ' and only then reports Succeeded.
        drawingstandboiler.ShowDialog()

        Return Result.Succeeded
    End Function

End Class
