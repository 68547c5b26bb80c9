' Revit external command that first runs a lock check and then opens a modeless DeleteHangerForm
' tied to a DeleteHangerEventHandler raised through an ExternalEvent.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class DeleteHanger
    Implements IExternalCommand

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Item1 of the returned tuple is the pass flag; when it is False, a prompt is shown and
        ' the command fails before any form is built.
        If LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.AssemblyNumber).Item1 = False Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return Result.Failed
        End If


        Dim app As UIApplication = commandData.Application
        Dim doc As Document = app.ActiveUIDocument.Document

        Dim m_Form = New DeleteHangerForm

        ' The handler and form hold references to each other, and the ExternalEvent is created
        ' from that handler here in the command context, before the form is shown.
        m_Form.m_Handler = New DeleteHangerEventHandler
        m_Form.m_Handler.NewForm = m_Form
        m_Form.m_ExEvent = ExternalEvent.Create(m_Form.m_Handler)

        m_Form.Show(New PeltaTia.WindowsHandler())

        Return Result.Succeeded


    End Function

End Class
