' Shows the diaphragm wall summary form for the active document once GJCheckDog passes. The form
' is initialised with the command data and document and placed on the current screen. It is then
' shown modelessly under the pub_handle window, and only after that asked to load its wall data.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports LockClass
Imports RebarFunc
Imports RebarPort
Imports BaseControlLib
Imports BaseControlLib.ControlHelper
<Journaling(JournalingMode.NoCommandData)>
<Regeneration(RegenerationOption.Manual)>
<Transaction(TransactionMode.Manual)>
Public Class DiaphragmWallSummaryCmd
    Implements IExternalCommand


    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        '检查加密狗
        If Not GJCheckDog() Then
            Return Result.Failed
        End If

        LogTextClass.WriteLogText("点击【地连墙汇总】")

        Dim doc As Document = commandData.Application.ActiveUIDocument.Document


        Dim dlg As DiaphragmWallSummaryForm = New DiaphragmWallSummaryForm()
        dlg.InitForm(commandData, doc)
        FormTool.SetFormCurrentScreen(dlg)
        dlg.Show(Control.FromHandle(pub_handle))
        ' The data load is skipped when the form was already disposed by the time Show returned.
        If Not dlg.IsDisposed Then
            dlg.LoadWallFormData()
        End If

        Return Result.Succeeded
    End Function

End Class
