' Opens the avoidance check form. It logs the click and initialises the shared command data, then
' ends with Succeeded without opening a second form when AvoidanceCheckForm reports it is already
' open.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports RebarFunc
Imports BaseControlLib

''' <summary>
''' 避让检查
''' </summary>

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class AvoidanceCheckCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute


        LogTextClass.WriteLogText("点击【避让检查】")
        '初始化CommandData
        Call InitRebarFuncCommandData(commandData)

        If AvoidanceCheckForm.IsOpen Then Return Result.Succeeded
        ' Init gets the active UI document straight from commandData.
        AvoidanceCheckForm.init(commandData.Application.ActiveUIDocument)

        Return Result.Succeeded
    End Function

End Class
