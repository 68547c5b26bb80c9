Imports Autodesk.Revit.DB

Namespace Global.AZFMRevit
    ''' <summary>
    ''' The MEP helpers of the conversion library (AZFMRevit) that 069's pipe and duct conversions call; the tree lacks
    ''' the library. Written from those callers, with the members they use.
    ''' </summary>
    Public Class FMPublicBLL
        ''' <summary>
        ''' Whether the run is connected at its end nearest the point: the connector there (its end connectors, the one
        ''' closest to pt) is joined to another run or fitting.
        ''' </summary>
        Public Shared Function IsConnectedNearByXYZ(ByVal pt As XYZ, ByVal mepCurve As MEPCurve) As Boolean
            If pt Is Nothing OrElse mepCurve Is Nothing OrElse mepCurve.ConnectorManager Is Nothing Then Return False
            Dim nearest As Connector = Nothing
            For Each conn As Connector In mepCurve.ConnectorManager.Connectors
                If conn.ConnectorType <> ConnectorType.End Then Continue For
                If nearest Is Nothing OrElse conn.Origin.DistanceTo(pt) < nearest.Origin.DistanceTo(pt) Then nearest = conn
            Next
            Return nearest IsNot Nothing AndAlso nearest.IsConnected
        End Function
    End Class
End Namespace
