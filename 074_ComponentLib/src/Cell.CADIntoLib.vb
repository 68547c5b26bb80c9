' A cell of a table that ComTableServer reads from a drawing, with what 069 CADIntoLibIxreVik's table conversions
' (TableChangeForm, TJTableChange and its table classes, DrawingsCatalogueTable) call on it, written from those callers.
Imports CadLib

Namespace Global.RebarChange
    Public Class Cell
        ''' <summary>The closed region of the cell.</summary>
        Public Union As UnionBlock
        ''' <summary>The texts of the cell, joined.</summary>
        Public Text As String
        ''' <summary>The text objects of the cell.</summary>
        Public tObjs As List(Of TextObjectBlock)
        ''' <summary>Row and column numbers that the table form gives the cell.</summary>
        Public RowIndex As Integer
        Public ColumnIndex As Integer

        ''' <summary>True when the middle height of either cell lies within the height of the other.</summary>
        Public Function isSameRow(ByVal other As Cell) As Boolean
            Return other.isRowBelongTo(Me) OrElse isRowBelongTo(other)
        End Function

        ''' <summary>True when the middle height of this cell lies within the height of other (a row of a merged cell).</summary>
        Public Function isRowBelongTo(ByVal other As Cell) As Boolean
            Dim y As Double = (Union.DblMbr.YMin + Union.DblMbr.YMax) / 2
            Return y >= other.Union.DblMbr.YMin AndAlso y <= other.Union.DblMbr.YMax
        End Function

        ''' <summary>True when the middle width of either cell lies within the width of the other.</summary>
        Public Function isSameColumn(ByVal other As Cell) As Boolean
            Return IsColumnIn(Me, other) OrElse IsColumnIn(other, Me)
        End Function

        ''' <summary>True when this cell lies to the right of other (its middle further right).</summary>
        Public Function IsOnRight(ByVal other As Cell) As Boolean
            Return Union.DblMbr.XMin + Union.DblMbr.XMax > other.Union.DblMbr.XMin + other.Union.DblMbr.XMax
        End Function

        Private Shared Function IsColumnIn(ByVal a As Cell, ByVal b As Cell) As Boolean
            Dim x As Double = (a.Union.DblMbr.XMin + a.Union.DblMbr.XMax) / 2
            Return x >= b.Union.DblMbr.XMin AndAlso x <= b.Union.DblMbr.XMax
        End Function
    End Class
End Namespace
