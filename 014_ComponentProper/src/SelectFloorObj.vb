' An external command whose Execute returns Succeeded without a licence check or any document
' access; unlike the other commands, it has no Journaling attribute.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
Public Class SelectFloorObj
    Implements IExternalCommand

    ''' <summary>
    ''' Starts as Nothing, and Execute never sets it.
    ''' </summary>
    Public levelId As ElementId = Nothing

    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute

        Return Result.Succeeded

    End Function
End Class
