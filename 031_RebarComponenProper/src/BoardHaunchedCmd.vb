' Opens BoardHaunchedForm as a modeless window. After logging the click and initialising the
' shared command data, it returns early if a form is already open. Otherwise it gives a new form
' the active UI document and shows it owned by the window behind pub_handle.
Imports System.Windows.Forms
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Func
Imports RebarFunc
Imports BaseControlLib

''' <summary>
''' 板马凳
''' </summary>
''' 
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class BoardHaunchedCmd
    Implements IExternalCommand

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        LogTextClass.WriteLogText("点击【板马凳】")

        Call InitRebarFuncCommandData(commandData)

        If BoardHaunchedForm.isOpen Then Return Result.Succeeded
        Dim boardHauncheForm As BoardHaunchedForm = New BoardHaunchedForm()
        boardHauncheForm.uidoc = commandData.Application.ActiveUIDocument
        ' Show with an owner returns at once, so the command finishes while the form stays open.
        boardHauncheForm.Show(Control.FromHandle(pub_handle))


        Return Result.Succeeded
    End Function

End Class
