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

        ''' <summary>
        ''' Joins the runs whose free ends meet, each meeting point by the number of ends there: two ends of one line a
        ''' plain join (a transition where their sizes differ), two at an angle an elbow, three a tee (the two in one
        ''' line the main run), four a cross. Runs in its own transaction; what can't be joined comes back as a failure.
        ''' </summary>
        Public Shared Function ConnectPipesByClassify(ByVal doc As Document, ByVal curves As List(Of MEPCurve)) As List(Of Model.FailureData)
            Dim fails As New List(Of Model.FailureData)
            If curves Is Nothing OrElse curves.Count < 2 Then Return fails
            Dim joints As New List(Of List(Of Connector))
            For Each mepCurve In curves.Distinct()
                If mepCurve Is Nothing OrElse mepCurve.ConnectorManager Is Nothing Then Continue For
                For Each conn As Connector In mepCurve.ConnectorManager.Connectors
                    If conn.ConnectorType <> ConnectorType.End OrElse conn.IsConnected Then Continue For
                    Dim joint = joints.FirstOrDefault(Function(j) j(0).Origin.DistanceTo(conn.Origin) < JoinTolerance)
                    If joint Is Nothing Then joints.Add(New List(Of Connector) From {conn}) Else joint.Add(conn)
                Next
            Next
            ' the transaction name and the failure texts below are chosen here
            Using tr As New Transaction(doc, "连接管线")
                tr.Start()
                For Each joint In joints.Where(Function(j) j.Count >= 2)
                    Try
                        Select Case joint.Count
                            Case 2
                                If IsInLine(joint(0), joint(1)) Then
                                    If doc.Create.NewTransitionFitting(joint(0), joint(1)) Is Nothing Then joint(0).ConnectTo(joint(1))
                                Else
                                    doc.Create.NewElbowFitting(joint(0), joint(1))
                                End If
                            Case 3
                                Dim main = InLinePair(joint)
                                If main Is Nothing Then Throw New InvalidOperationException("三通处没有共线的主管")
                                doc.Create.NewTeeFitting(main.Item1, main.Item2, joint.First(Function(c) c IsNot main.Item1 AndAlso c IsNot main.Item2))
                            Case 4
                                Dim main = InLinePair(joint)
                                If main Is Nothing Then Throw New InvalidOperationException("四通处没有共线的主管")
                                Dim others = joint.Where(Function(c) c IsNot main.Item1 AndAlso c IsNot main.Item2).ToList()
                                doc.Create.NewCrossFitting(main.Item1, main.Item2, others(0), others(1))
                            Case Else
                                Throw New InvalidOperationException("一点处的管线端点过多")
                        End Select
                    Catch ex As Exception
                        fails.Add(New Model.FailureData(joint.Select(Function(c) c.Owner.Id).ToList(), ex.Message))
                    End Try
                Next
                tr.Commit()
            End Using
            Return fails
        End Function

        ''' <summary>
        ''' Joins the free connectors of the instances (fittings, accessories, terminals) to the free ends of the runs
        ''' that meet them. Runs in the caller's transaction.
        ''' </summary>
        Public Shared Sub ConnectFamilyInstance(ByVal doc As Document, ByVal instances As List(Of FamilyInstance))
            If instances Is Nothing OrElse instances.Count = 0 Then Exit Sub
            Dim runEnds As New List(Of Connector)
            For Each run As MEPCurve In New FilteredElementCollector(doc).OfClass(GetType(MEPCurve)).Cast(Of MEPCurve)()
                If run.ConnectorManager Is Nothing Then Continue For
                runEnds.AddRange(run.ConnectorManager.Connectors.Cast(Of Connector)().Where(Function(c) c.ConnectorType = ConnectorType.End))
            Next
            For Each instance In instances
                If instance Is Nothing OrElse instance.MEPModel Is Nothing OrElse instance.MEPModel.ConnectorManager Is Nothing Then Continue For
                For Each conn As Connector In instance.MEPModel.ConnectorManager.Connectors
                    If conn.IsConnected Then Continue For
                    Dim runEnd = runEnds.FirstOrDefault(Function(c) Not c.IsConnected AndAlso c.Origin.DistanceTo(conn.Origin) < JoinTolerance)
                    If runEnd IsNot Nothing Then conn.ConnectTo(runEnd)
                Next
            Next
        End Sub

        ''' <summary>Ends closer than this (feet, about 3 mm; a value chosen here) meet.</summary>
        Private Const JoinTolerance As Double = 0.01

        ''' <summary>The way the run goes from this end.</summary>
        Private Shared Function RunDirection(ByVal conn As Connector) As XYZ
            Dim curve = CType(conn.Owner.Location, LocationCurve).Curve
            Dim other = If(curve.GetEndPoint(0).DistanceTo(conn.Origin) < curve.GetEndPoint(1).DistanceTo(conn.Origin), curve.GetEndPoint(1), curve.GetEndPoint(0))
            Return (other - conn.Origin).Normalize()
        End Function

        ''' <summary>Whether the two runs go on from their meeting point in opposite ways, i.e. in one line.</summary>
        Private Shared Function IsInLine(ByVal a As Connector, ByVal b As Connector) As Boolean
            Return RunDirection(a).DotProduct(RunDirection(b)) < -0.999
        End Function

        Private Shared Function InLinePair(ByVal joint As List(Of Connector)) As Tuple(Of Connector, Connector)
            For i As Integer = 0 To joint.Count - 1
                For k As Integer = i + 1 To joint.Count - 1
                    If IsInLine(joint(i), joint(k)) Then Return Tuple.Create(joint(i), joint(k))
                Next
            Next
            Return Nothing
        End Function
    End Class
End Namespace

Namespace Global.AZFMRevit.Model
    ''' <summary>A meeting point of runs that could not be joined: the runs there and why.</summary>
    Public Class FailureData
        Public ReadOnly ElementIds As List(Of ElementId)
        Public ReadOnly Message As String

        Public Sub New(ByVal elementIds As List(Of ElementId), ByVal message As String)
            Me.ElementIds = elementIds
            Me.Message = message
        End Sub
    End Class
End Namespace
