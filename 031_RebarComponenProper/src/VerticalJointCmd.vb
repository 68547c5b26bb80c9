' After the lock check, opens the vertical connection form as a modeless window owned by
' pub_handle and gives it the active UI document.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DrawJoint9

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class VerticalJointCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not LockClass.WELSAVIOLockClass.GJCheckDog() Then
            Return Result.Failed
        End If
        LogTextClass.WriteLogText("竖向连接")
        ' The shared isOpen flag stops a second form from opening; the command still returns
        ' Succeeded then.
        If Not VerticalJointForm.isOpen Then
            Dim jointForm As VerticalJointForm = New VerticalJointForm()
            ' newUIDoc is set before Show, so the form has the document when it first appears.
            jointForm.newUIDoc = commandData.Application.ActiveUIDocument
            jointForm.Show(System.Windows.Forms.Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
        End If
        Return Result.Succeeded
    End Function
End Class
