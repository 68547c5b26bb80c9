Imports Autodesk.Revit.DB

''' <summary>
''' 图元公共操作。
''' (The first commit lacks this class; BaseProperty calls GetElementAllConnector. Written from that caller.)
''' </summary>
Public NotInheritable Class ElementCommon
    ''' <summary>
    ''' 获取管线或族实例的所有连接件；filter 为 Nothing 时返回全部。
    ''' </summary>
    Public Shared Function GetElementAllConnector(elem As Element, filter As Func(Of Connector, Boolean)) As List(Of Connector)
        Dim result As New List(Of Connector)
        Dim connectors As ConnectorSet = Nothing
        If TypeOf elem Is MEPCurve Then
            connectors = CType(elem, MEPCurve).ConnectorManager.Connectors
        ElseIf TypeOf elem Is FamilyInstance AndAlso CType(elem, FamilyInstance).MEPModel IsNot Nothing Then
            connectors = CType(elem, FamilyInstance).MEPModel.ConnectorManager?.Connectors
        End If
        If connectors Is Nothing Then Return result
        For Each connector As Connector In connectors
            If filter Is Nothing OrElse filter(connector) Then result.Add(connector)
        Next
        Return result
    End Function
End Class
