' Revit external-event handler whose Execute does nothing when raised; GetName supplies the label
' Revit reports for the event.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Public Class ExecuteEventClassUpdateTool
    Implements IExternalEventHandler
    Public typeName As String = String.Empty
    Public Sub New()
    End Sub
    Public Sub Execute(ByVal app As UIApplication) Implements IExternalEventHandler.Execute
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "管理参数事件处理！"
    End Function
End Class
