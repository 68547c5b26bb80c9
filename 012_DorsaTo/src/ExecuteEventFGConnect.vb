''' <summary>
''' Revit external event handler that, when raised, repeatedly calls OperationElement on the shared
''' form until the shared isClose flag is True, so CurrentFrm must be set beforehand.
''' </summary>
Public Class ExecuteEventFGConnect
    Implements Autodesk.Revit.UI.IExternalEventHandler

    Private Shared m_CurrentFrm As FGConnectFrm
    Private Shared m_isClose As Boolean

    Public Shared Property CurrentFrm As FGConnectFrm
        Get
            Return m_CurrentFrm
        End Get
        Set(value As FGConnectFrm)
            m_CurrentFrm = value
        End Set
    End Property

    Public Shared Property isClose As Boolean
        Get
            Return m_isClose
        End Get
        Set(value As Boolean)
            m_isClose = value
        End Set
    End Property

    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        Dim curDoc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
        Dim uidoc As Autodesk.Revit.UI.UIDocument = app.ActiveUIDocument

        ' The loop holds Revit's API context for its whole run and ends only when isClose is set
        ' elsewhere; if isClose is already True, OperationElement is never called.
        While isClose = False
            CurrentFrm.OperationElement()
        End While
    End Sub

    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        ' Revit reports this text as the handler's name.
        Return "Execute Event FGConnect"
    End Function

End Class
