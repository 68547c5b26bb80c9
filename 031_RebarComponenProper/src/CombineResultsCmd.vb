' Runs the combine-results step. The command fails at once when GJCheckDog returns False.
' Otherwise it logs the click, hands the work to a new CombineResultsClass through init, and then
' reports Succeeded.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports LockClass
Imports RebarFunc
Imports BaseControlLib.Progress

''' <summary>
''' 合并结果
''' </summary>

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class CombineResultsCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        '检查加密狗
        If Not GJCheckDog() Then
            Return Result.Failed
        End If


        LogTextClass.WriteLogText("点击【合并结果】")
        Dim combineResultsCls As New CombineResultsClass
        combineResultsCls.init()
        Return Result.Succeeded
    End Function

End Class
