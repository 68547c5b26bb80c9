Imports Autodesk.Revit.UI

''' <summary>
''' A change to the model that RevitCommandManager.SendCommand hands to the host, which runs it (ChangeModel) in its
''' own turn with the arguments given to SendCommand.
''' </summary>
Public Interface IModelUpdata
    Sub ChangeModel(app As UIApplication, ParamArray args() As Object)
End Interface
