Imports Autodesk.Revit.UI

''' <summary>
''' CommandEventCutFloor, the handler that CutFloorEx.NewLines raises as the posted line command starts, which the tree
''' lacks: written from its caller and beside the other line handlers (CommandEventZS, CommandEventHJD). Revit runs it
''' once the drawing of plan lines is over, and it cuts the floor by them (CutFloorEx.NewLinesEnded).
''' </summary>
Public Class CommandEventCutFloor
    Implements IExternalEventHandler

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        CutFloorEx.NewLinesEnded()
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "PostDetailLine"
    End Function
End Class
