' Runs as a Revit external event handler whose only work is to call
' SupplementRecogniFrm.RemoveAllTrigger inside Revit's API context.
Imports CADIntoLibIxreVik.DealBeamDetailCommand
Imports CADIntoLibIxreVik.BeamDetailLineCommand
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADIntoLibIxreVik.BeamChangQDDCommand

Public Class NewCommandEventSupplementRecogn : Implements IExternalEventHandler
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute
        SupplementRecogniFrm.RemoveAllTrigger()

    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        ' Revit reads this name as the handler's label.
        Return "PostDetailLine"
    End Function
End Class
