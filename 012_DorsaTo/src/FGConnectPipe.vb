' Revit command that checks the license lock, fills PubModule and opens FGConnectFrm modelessly
' unless CommonClass.IsFromOpen says it is already open. Execute returns right after showing it,
' so the form's work runs after the command has ended.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices
Imports System.Windows.Forms
Imports PeltaTia

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class FGConnectPipe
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
        Dim fgdelfrm As FGConnectFrm = New FGConnectFrm(uiapp)
        Dim isopen = False
        For Each item As Form In System.Windows.Forms.Application.OpenForms
            If item.Name = fgdelfrm.Name Then
                isopen = True
                Exit For
            End If

        Next
        ' The current process's main window handle is turned into a Control with
        ' Control.FromHandle, and that control is passed to Show as the owner.
        Dim modtowin = Process.GetCurrentProcess.MainWindowHandle

        ' When IsFromOpen returns True, the instance created above is never shown.
        If CommonClass.IsFromOpen(fgdelfrm) = False Then
            fgdelfrm.Show(Control.FromHandle(modtowin))
        End If
        Return Result.Succeeded


    End Function


End Class
