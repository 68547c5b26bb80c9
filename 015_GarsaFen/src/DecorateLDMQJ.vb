' Revit external command that opens a modeless LDMQJForm for the 幕墙 specialty. It first requires a
' passing dongle check and no form already held in PubModule.m_Handler. It then records the
' command data, initializes Decorate, and shows the form under a WindowsHandler owner.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports FuncIxreVik
Imports ComponentFunctionLib

''' <summary>
''' With manual transaction mode, Revit opens no transaction for this command, so any edits need
''' their own.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class DecorateLDMQJ
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document


    Public Function Execute(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        ' Only Item1 of the returned tuple is read.
        Dim ddd = LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.幕墙)
        If Not ddd.Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If

        ' A form already stored in the shared handler makes any further launch fail.
        If PubModule.m_Handler.m_Form IsNot Nothing Then
            Return Result.Failed
        End If

        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document

        Dim tempFrm As New LDMQJForm
        ''记录窗体
        If GeometryClass.IsFromOpen(tempFrm) Then
            ' Each early exit disposes the form, which has not been displayed yet.
            tempFrm.Dispose()
            Return Result.Succeeded
        End If
        If Not Decorate.Init(commandData.Application, commandData.Application.ActiveUIDocument, Decorate.ldmqjClassid) Then
            tempFrm.Dispose()
            Return Result.Succeeded
        End If
        tempFrm.Init(Decorate.m_activeDoc)
        ' The form is stored before Show, so the check above blocks repeat launches while this
        ' form is held.
        PubModule.m_Handler.m_Form = tempFrm
        Dim ownerWindow As System.Windows.Forms.IWin32Window = New PeltaTia.WindowsHandler()
        ' Show, unlike ShowDialog, lets Execute return while the form stays open.
        tempFrm.Show(ownerWindow)
        Return Result.Succeeded
    End Function

End Class
