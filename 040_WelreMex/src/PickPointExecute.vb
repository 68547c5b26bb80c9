' Lets the user pick points repeatedly with nearest-snap. After each pick, the picked point's X, Y
' and Z coordinates become the status prompt for the next pick. Pressing Esc ends the chain, and
' the command returns Succeeded.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)>
Public Class PickPointExecute : Implements IExternalCommand
    Dim doc As Document
    Dim uiDoc As UIDocument
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        doc = commandData.Application.ActiveUIDocument.Document
        uiDoc = commandData.Application.ActiveUIDocument
        pickPoint("选取点")


        Return Result.Succeeded
    End Function
    ''' <summary>
    '''     选择点
    ''' </summary>
    Private Sub pickPoint(str As String)
        Dim point As XYZ = New XYZ
        Try
            ' The pick runs inside a transaction that is committed without any model change.
            Using te As Transaction = New Transaction(doc)
                te.Start("pick")
                point = uiDoc.Selection.PickPoint(ObjectSnapTypes.Nearest, str)
                te.Commit()
            End Using
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Return
        End Try
        ' Each pick recurses once, and coordinates are in Revit internal units (feet); for
        ' example, a pick at (1.5, 2, 0) shows the prompt "1.5,2,0".
        pickPoint(point.X.ToString() & "," & point.Y.ToString() & "," & point.Z.ToString())
    End Sub
End Class
