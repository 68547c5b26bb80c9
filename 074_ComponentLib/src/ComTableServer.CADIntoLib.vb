' The table reader that 069 CADIntoLibIxreVik's table conversions (TableChangeForm, DrawingsCatalogueTable) and lane cut
' (LaneCut) call, written from those callers: the closed regions that the table lines enclose (the cells), and the texts
' whose insertion points lie inside each of them. It works on the drawing data in memory (078's OverlayClass.ClosedAreas),
' as the lane and parking conversions do.
Imports CadLib

Namespace Global.RebarChange
    Public Class ComTableServer
        Private ReadOnly mCadObj As CadCore
        Private ReadOnly mLines As List(Of PolyLineBlock)
        Private ReadOnly mTexts As List(Of TextObjectBlock)
        Private mUnionCol As List(Of UnionBlock)

        ''' <summary>cad: the drawing the lines come from (the data in memory does not need it); lines: the table lines;
        ''' texts: the texts to place in the cells.</summary>
        Public Sub New(ByVal cad As CadCore, ByVal lines As List(Of PolyLineBlock), ByVal texts As List(Of TextObjectBlock))
            mCadObj = cad
            mLines = If(lines, New List(Of PolyLineBlock))
            mTexts = If(texts, New List(Of TextObjectBlock))
        End Sub

        ''' <summary>The smallest closed regions that the lines enclose, cut where they cross; empty when they close none.</summary>
        Public Function GetmUnionCol() As List(Of UnionBlock)
            If mUnionCol IsNot Nothing Then Return mUnionCol
            mUnionCol = New List(Of UnionBlock)
            If mLines.Count = 0 Then Return mUnionCol
            mUnionCol = Global.GraphicsMathLib.OverlayClass.ClosedAreas(mLines.Cast(Of GraphicsBlock).ToArray())
            Return mUnionCol
        End Function

        ''' <summary>
        ''' One cell for each region that holds at least one text insertion point: a text goes to the smallest region
        ''' holding it, and the texts of a cell are joined top to bottom, then left to right, with a tab between them.
        ''' The cells come top to bottom, then left to right.
        ''' </summary>
        Public Function GetAllTextCells() As List(Of Cell)
            Dim unions As List(Of UnionBlock) = GetmUnionCol()
            Dim found As New Dictionary(Of UnionBlock, List(Of TextObjectBlock))
            For Each t As TextObjectBlock In mTexts
                If t Is Nothing Then Continue For
                Dim pt As New PointDouble(t.X, t.Y)
                Dim best As UnionBlock = Nothing
                Dim bestArea As Double = Double.MaxValue
                For Each u As UnionBlock In unions
                    If Not OverlayBox(u.DblMbr, pt) Then Continue For
                    If Not Global.Func.LayerObjectClass.IsVisible(u, pt) Then Continue For
                    Dim area As Double = (u.DblMbr.XMax - u.DblMbr.XMin) * (u.DblMbr.YMax - u.DblMbr.YMin)
                    If area < bestArea Then
                        best = u
                        bestArea = area
                    End If
                Next
                If best Is Nothing Then Continue For
                If Not found.ContainsKey(best) Then found.Add(best, New List(Of TextObjectBlock))
                found(best).Add(t)
            Next
            Dim cells As New List(Of Cell)
            For Each kv As KeyValuePair(Of UnionBlock, List(Of TextObjectBlock)) In found
                Dim texts As List(Of TextObjectBlock) = kv.Value.OrderByDescending(Function(x) x.Y).ThenBy(Function(x) x.X).ToList()
                Dim c As New Cell
                c.Union = kv.Key
                c.tObjs = texts
                c.Text = String.Join(vbTab, texts.Select(Function(x) x.TextStr))
                cells.Add(c)
            Next
            Return cells.OrderByDescending(Function(x) x.Union.DblMbr.YMax).ThenBy(Function(x) x.Union.DblMbr.XMin).ToList()
        End Function

        Private Shared Function OverlayBox(ByVal mbr As MBRDoubleVar, ByVal pt As PointDouble) As Boolean
            Return pt.X >= mbr.XMin AndAlso pt.X <= mbr.XMax AndAlso pt.Y >= mbr.YMin AndAlso pt.Y <= mbr.YMax
        End Function
    End Class
End Namespace
