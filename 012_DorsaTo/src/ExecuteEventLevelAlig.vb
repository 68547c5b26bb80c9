Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

''' <summary>
''' 管线对齐 (AZAlignment), raised by AligFrm's 对齐 button. The user picks the run to align to, then frames the runs to
''' align; each is moved straight up or down so that its top, centre or bottom (AligFrm.AligMode) lies level with the
''' first run's. Runs that aren't level (risers) are left as they are.
''' </summary>
Public Class ExecuteEventLevelAlig
    Implements IExternalEventHandler

    ''' <summary>
    ''' The height of the run's section (its diameter when round), in feet.
    ''' </summary>
    Private Shared Function SectionHeight(run As MEPCurve) As Double
        If run.ConnectorManager.Connectors.Cast(Of Connector)().First().Shape = ConnectorProfileType.Round Then
            Return run.Diameter
        End If
        Return run.Height
    End Function

    ''' <summary>
    ''' The elevation of the run's top (mode 0), centre (1) or bottom (2); Nothing when the run isn't level.
    ''' </summary>
    Private Shared Function AlignElevation(run As MEPCurve, mode As Integer) As Double?
        Dim c = CType(run.Location, LocationCurve).Curve
        If Math.Abs(c.GetEndPoint(0).Z - c.GetEndPoint(1).Z) > 0.0001 Then Return Nothing
        Dim z = c.GetEndPoint(0).Z
        Select Case mode
            Case 0
                Return z + SectionHeight(run) / 2
            Case 2
                Return z - SectionHeight(run) / 2
            Case Else
                Return z
        End Select
    End Function

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim uidoc As UIDocument = app.ActiveUIDocument
        Dim doc As Document = uidoc.Document
        Dim baseRun As MEPCurve = Nothing
        Dim picked As IList(Of Reference) = Nothing
        Try
            baseRun = TryCast(doc.GetElement(uidoc.Selection.PickObject(ObjectType.Element, "请选择对齐基准管线")), MEPCurve)
            If baseRun Is Nothing Then Return
            picked = uidoc.Selection.PickObjects(ObjectType.Element, "请选择要对齐的管线")
        Catch ex As Autodesk.Revit.Exceptions.OperationCanceledException
            Return
        End Try
        Dim target = AlignElevation(baseRun, AligFrm.AligMode)
        If target Is Nothing Then
            TaskDialog.Show("提示", "基准管线不是水平管线")
            Return
        End If
        Using ts As New Transaction(doc, "管线对齐")
            ts.Start()
            For Each r As Reference In picked
                Dim run = TryCast(doc.GetElement(r), MEPCurve)
                If run Is Nothing OrElse run.Id = baseRun.Id Then Continue For
                Dim z = AlignElevation(run, AligFrm.AligMode)
                If z Is Nothing OrElse Math.Abs(target.Value - z.Value) < 0.0001 Then Continue For
                ElementTransformUtils.MoveElement(doc, run.Id, New XYZ(0, 0, target.Value - z.Value))
            Next
            ts.Commit()
        End Using
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Execute Event Level Alig"
    End Function
End Class
