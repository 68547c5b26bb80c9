' Revit external command that sets up shared rebar command data and opens one modeless window for
' this tool. The window's owner is the control found from the host window handle.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func

<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)> _
Public Class ChangeLengthCmd
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        LogTextClass.WriteLogText("开始《变换钢筋方向-构件》")
        RebarFunc.PubModule.InitRebarFuncCommandData(commandData)

        ' If the window is already open, the command returns Succeeded without initializing or
        ' showing a second one.
        If ChangeLengthForm.IsOpen Then
            Return Result.Succeeded
        End If
        ChangeLengthClass.init(commandData)
        ChangeLengthClass.form.Show(System.Windows.Forms.Control.FromHandle(FuncIxreVik.PubModule.pub_handle))

        Return Result.Succeeded
    End Function
End Class
