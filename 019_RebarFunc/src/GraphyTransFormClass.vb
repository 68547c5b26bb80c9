' RebarFunc.GraphyTransFormClass: turns a face's edges into plan outlines (mm), written from its caller in
' CxToolClass (the member's outline seen from above). Partial, so the other members its callers in 027 name can stand
' beside it in files of their own.
Imports Autodesk.Revit.DB
Imports CadLib

Partial Public Class GraphyTransFormClass
    ''' <summary>
    ''' Each edge of the loop as a plan piece (X, Y in mm): a straight piece, or an arc through the edge's middle when
    ''' the middle lies off the chord.
    ''' </summary>
    Public Shared Sub GetFaceEdgeCol(ByVal edges As EdgeArray, ByRef outpoints() As GraphicsBlock)
        Dim list As New List(Of GraphicsBlock)
        For Each edge As Edge In edges
            Dim c As Curve = edge.AsCurve()
            Dim b As PointDouble = ToPlan(c.GetEndPoint(0))
            Dim e As PointDouble = ToPlan(c.GetEndPoint(1))
            Dim m As PointDouble = ToPlan(c.Evaluate(0.5, True))
            Dim piece As GraphicsBlock
            If TypeOf c Is Line Then
                piece = GraphicsMathLib.LayerObjectClass.ConstructGraphy(b, e)
            Else
                piece = GraphicsMathLib.LayerObjectClass.ConstructGraphy(b, e, m)
            End If
            If piece IsNot Nothing Then list.Add(piece)
        Next
        outpoints = list.ToArray()
    End Sub

    Private Shared Function ToPlan(ByVal pt As XYZ) As PointDouble
        Return New PointDouble(pt.X * 304.8, pt.Y * 304.8)
    End Function
End Class
