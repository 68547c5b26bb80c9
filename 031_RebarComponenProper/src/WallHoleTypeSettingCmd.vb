' Shows one shear-wall opening settings form at a time, kept in a shared field across command
' runs. The form is placed on the current screen and shown modelessly, owned by pub_handle.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControlLib

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class WallHoleTypeSettingCmd
    Implements IExternalCommand

    ''' <summary>
    ''' Shared across every run of this command; while it holds a form, Execute returns without
    ''' making another.
    ''' </summary>
    Public Shared wallHoleForm As ShearWallOpeningForm = Nothing

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        If Not LockClass.WELSAVIOLockClass.GJCheckDog() Then
            Return Result.Failed
        End If
        ' An existing form short-circuits the command before logging, so only runs that create a
        ' form write a log entry.
        If wallHoleForm IsNot Nothing Then
            Return Result.Succeeded
        End If
        LogTextClass.WriteLogText("墙洞类型设置")
        wallHoleForm = New ShearWallOpeningForm()
        Dim frm As System.Windows.Forms.Form = wallHoleForm
        ControlHelper.FormTool.SetFormCurrentScreen(frm)
        wallHoleForm = CType(frm, ShearWallOpeningForm)
        wallHoleForm.Show(System.Windows.Forms.Control.FromHandle(FuncIxreVik.PubModule.pub_handle))
        Return Result.Succeeded
    End Function
End Class
