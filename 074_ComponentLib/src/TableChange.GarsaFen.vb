' RebarChange.TableChange: a table read from the lines and texts of a drawing, with each cell's row and column, that 015
' GarsaFen (RoomAutoEx, 识别装饰表) and 069 CADIntoLibIxreVik (DLJCTableChangeFrm) call and the tree lacks; written from those
' callers. The cells come from ComTableServer (the regions the lines close, with the texts inside them); their rows and
' columns are the places of their top and left edges among all the edges of the table's regions, counted from 1 (row 1 is
' the top row, column 1 the left column). A horizontal table (headers in the first column) is read turned: its columns
' become rows.
Imports CadLib

Namespace Global.RebarChange
    Public Class TableChange
        ''' <summary>Edges closer than this (drawing units) are one grid line.</summary>
        Private Const EdgeTolerance As Double = 1   ' chosen here

        ''' <summary>The number of columns of the last table read (the largest ColumnIndex).</summary>
        Public Shared XMaxColumnCount As Integer = 0
        ''' <summary>The number of rows of the last table read (the largest RowIndex).</summary>
        Public Shared YMaxColumnCount As Integer = 0

        ''' <summary>
        ''' The cells that hold text, with RowIndex and ColumnIndex set. xtable gets one Collection of cells per row,
        ''' keyed by the row number as a string; ytable one per column, keyed by the column number.
        ''' </summary>
        Public Shared Function GetTableChangeData(ByVal lines As List(Of PolyLineBlock), ByVal texts As List(Of TextObjectBlock),
                                                  ByVal bHorizontal As Boolean, ByRef xtable As Collection, ByRef ytable As Collection) As List(Of Cell)
            xtable = New Collection
            ytable = New Collection
            XMaxColumnCount = 0
            YMaxColumnCount = 0
            Dim server As New ComTableServer(Nothing, lines, texts)
            Dim cells As List(Of Cell) = server.GetAllTextCells()
            If cells.Count = 0 Then Return cells

            Dim tops As New List(Of Double)
            Dim lefts As New List(Of Double)
            For Each u As UnionBlock In server.GetmUnionCol()
                AddEdge(tops, u.DblMbr.YMax)
                AddEdge(lefts, u.DblMbr.XMin)
            Next
            tops.Sort()
            tops.Reverse()
            lefts.Sort()

            For Each c As Cell In cells
                Dim row As Integer = EdgeIndex(tops, c.Union.DblMbr.YMax)
                Dim col As Integer = EdgeIndex(lefts, c.Union.DblMbr.XMin)
                If bHorizontal Then
                    c.RowIndex = col
                    c.ColumnIndex = row
                Else
                    c.RowIndex = row
                    c.ColumnIndex = col
                End If
                XMaxColumnCount = Math.Max(XMaxColumnCount, c.ColumnIndex)
                YMaxColumnCount = Math.Max(YMaxColumnCount, c.RowIndex)
            Next

            Dim ordered As List(Of Cell) = cells.OrderBy(Function(x) x.RowIndex).ThenBy(Function(x) x.ColumnIndex).ToList()
            For Each c As Cell In ordered
                AddTo(xtable, c.RowIndex.ToString(), c)
                AddTo(ytable, c.ColumnIndex.ToString(), c)
            Next
            Return ordered
        End Function

        Private Shared Sub AddEdge(ByVal edges As List(Of Double), ByVal v As Double)
            For Each e As Double In edges
                If Math.Abs(e - v) < EdgeTolerance Then Return
            Next
            edges.Add(v)
        End Sub

        Private Shared Function EdgeIndex(ByVal edges As List(Of Double), ByVal v As Double) As Integer
            For i As Integer = 0 To edges.Count - 1
                If Math.Abs(edges(i) - v) < EdgeTolerance Then Return i + 1
            Next
            Return edges.Count
        End Function

        Private Shared Sub AddTo(ByVal table As Collection, ByVal key As String, ByVal c As Cell)
            If Not table.Contains(key) Then table.Add(New Collection, key)
            CType(table(key), Collection).Add(c)
        End Sub
    End Class
End Namespace
