Imports AxMxDrawXLib
Imports MxDrawXLib

' RaldaZa.MxBase.MxGraphic.GraphicFilter (absent from the tree): the entities of the current drawing picked by a rule —
' all of them, those selected, those near a point, in a rectangle or in a polyline — on the layers named (a comma-
' separated list; empty: every layer), written from the calls of MxCadDraw and 009. With pickableOnly, entities on
' layers that are off or locked, and entities the user may not pick, are left out.
Namespace MxGraphic
    Public Class GraphicFilter
        ''' <summary>The entities selected in the control (Nothing: in the current control).</summary>
        Public Shared Function GetSelectEntity(mxDraw As AxMxDrawX) As MxDrawEntity()
            If mxDraw IsNot Nothing Then mxDraw.MakeCurrentOcx()
            Dim ss As New MxDrawSelectionSet()
            ss.CurrentSelect(Nothing)
            Return ToArray(ss, False)
        End Function

        Public Shared Function GetAllEntity(layerName As String, filter As MxDrawResbuf, pickableOnly As Boolean) As MxDrawEntity()
            Dim ss As New MxDrawSelectionSet()
            ss.AllSelect(LayerFilter(layerName, filter))
            Return ToArray(ss, pickableOnly)
        End Function

        ''' <summary>The entities within the tolerance (pixels of the active drawing window) of the point.</summary>
        Public Shared Function GetEntityOfPoint(pt As MxDrawPoint, tolerance As Integer, layerName As String, filter As MxDrawResbuf, pickableOnly As Boolean) As MxDrawEntity()
            Dim dist As Double = tolerance
            If MxCadDraw.ActivityMxDraw IsNot Nothing Then dist = MxCadDraw.ActivityMxDraw.MxDraw.ViewLongToDocCoord(tolerance)
            Dim pt1 = GraphicConstruct.ConstructPoint(pt.x - dist, pt.y - dist, 0)
            Dim pt2 = GraphicConstruct.ConstructPoint(pt.x + dist, pt.y + dist, 0)
            Return GetEntityOfRect(pt1, pt2, layerName, filter, pickableOnly, True)
        End Function

        ''' <summary>The entities inside the rectangle, or (crossing) inside it or crossing its edge.</summary>
        Public Shared Function GetEntityOfRect(pt1 As MxDrawPoint, pt2 As MxDrawPoint, layerName As String, filter As MxDrawResbuf, pickableOnly As Boolean, crossing As Boolean) As MxDrawEntity()
            Dim ss As New MxDrawSelectionSet()
            Dim mode = If(crossing, MCAD_McSelect.mcSelectionSetCrossing, MCAD_McSelect.mcSelectionSetWindow)
            ss.Select(mode, pt1, pt2, LayerFilter(layerName, filter))
            Return ToArray(ss, pickableOnly)
        End Function

        ''' <summary>The entities inside the polyline's outline, or (crossing) inside it or crossing it.</summary>
        Public Shared Function GetEntityOfPl(pl As MxDrawPolyline, layerName As String, filter As MxDrawResbuf, pickableOnly As Boolean, crossing As Boolean) As MxDrawEntity()
            Dim pts As New MxDrawPointsClass()
            For i As Integer = 0 To pl.NumVerts - 1
                pts.Add2(pl.GetPointAt(i))
            Next
            Dim ss As New MxDrawSelectionSet()
            Dim mode = If(crossing, MCAD_McSelect.mcSelectionSetCrossingPolygon, MCAD_McSelect.mcSelectionSetWindowPolygon)
            ss.SelectByPolygon(mode, pts, LayerFilter(layerName, filter))
            Return ToArray(ss, pickableOnly)
        End Function

        ''' <summary>The filter with the layers of the list added (a new filter when none is given).</summary>
        Private Shared Function LayerFilter(layerName As String, filter As MxDrawResbuf) As MxDrawResbuf
            If String.IsNullOrWhiteSpace(layerName) Then Return filter
            If filter Is Nothing Then filter = New MxDrawResbufClass()
            For Each name As String In layerName.Split(","c)
                If name.Trim() <> "" Then filter.AddStringEx(name.Trim(), 8)
            Next
            Return filter
        End Function

        Private Shared Function ToArray(ss As MxDrawSelectionSet, pickableOnly As Boolean) As MxDrawEntity()
            Dim list As New List(Of MxDrawEntity)
            For i As Integer = 0 To ss.Count - 1
                Dim ent As MxDrawEntity = ss.Item(i)
                If pickableOnly AndAlso Not IsPickable(ent) Then Continue For
                list.Add(ent)
            Next
            Return list.ToArray()
        End Function

        Private Shared Function IsPickable(ent As MxDrawEntity) As Boolean
            If Not ent.Selectable Then Return False
            If ent.Database Is Nothing Then Return True
            Dim rec As MxDrawLayerTableRecord = ent.Database.GetLayerTable().GetAt(ent.Layer, False)
            Return rec Is Nothing OrElse Not (rec.Lock OrElse rec.IsOff)
        End Function
    End Class
End Namespace
