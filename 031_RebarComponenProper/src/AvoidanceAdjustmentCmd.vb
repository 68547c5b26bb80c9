' Opens the avoidance adjustment form for the active document. It logs the click, initialises the
' shared command data, and ends early with Succeeded when the form is already open, so only one is
' shown.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports RebarFunc
Imports BaseControlLib

''' <summary>
''' 避让调整
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class AvoidanceAdjustmentCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        LogTextClass.WriteLogText("点击【避让调整】")


        Call InitRebarFuncCommandData(commandData)

        If AvoidanceAdjustmentForm.IsOpen Then Return Result.Succeeded
        Dim avoidanceAdjustmentFrm As AvoidanceAdjustmentForm = New AvoidanceAdjustmentForm
        ' Init is called on the form type itself, with the active UI document taken from
        ' CommandData1.
        AvoidanceAdjustmentForm.init(CommandData1.Application.ActiveUIDocument)
        Return Result.Succeeded
    End Function

End Class
