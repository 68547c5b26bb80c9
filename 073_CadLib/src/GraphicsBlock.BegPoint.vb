' The begin-point-only form of GetBegEndPoint that 069 CADIntoLibIxreVik's column conversion (ComPoleChangeClass) and
' 058's insulation (BaoWenClass) call, which the tree lacks.
Partial Public MustInherit Class GraphicsBlock
    ''' <summary>The begin point of the graphic (as GetBegEndPoint gives it).</summary>
    Public Sub GetBegEndPoint(ByRef BegPT As PointDouble)
        Dim endPt As PointDouble
        GetBegEndPoint(BegPT, endPt)
    End Sub
End Class
