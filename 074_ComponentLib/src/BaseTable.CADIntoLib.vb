' The base of the table conversions of 069 CADIntoLibIxreVik (TJTableChange and the beam, door/window and column
' tables built on it), written from those classes: what each table does with the cells it is handed.
Namespace Global.RebarChange
    Public MustInherit Class BaseTable
        ''' <summary>Takes the form that shows the table.</summary>
        Public MustOverride Function InitUI(ByRef form As System.Windows.Forms.Form) As Boolean
        ''' <summary>Turns the cells of the drawing into grid rows.</summary>
        Public MustOverride Function ChangeToDataGridView(ByVal objDic As List(Of Cell)) As Integer
        ''' <summary>Makes the model types of the given grid rows (all rows when Nothing).</summary>
        Public MustOverride Function SelectSaveInRevit(ByVal Indexs As Integer()) As Boolean
        ''' <summary>Makes the model types of all grid rows.</summary>
        Public MustOverride Function SaveInRevit() As Boolean

        ''' <summary>Orders rows (collections of cells, the first cell the row's anchor) top to bottom, then left to right.</summary>
        Public Class TableRowOrderClass
            Implements IComparer(Of Collection)
            Public Function Compare(ByVal x As Collection, ByVal y As Collection) As Integer Implements IComparer(Of Collection).Compare
                Dim a As Cell = CType(x(1), Cell)
                Dim b As Cell = CType(y(1), Cell)
                Dim r As Integer = b.Union.DblMbr.YMax.CompareTo(a.Union.DblMbr.YMax)
                If r <> 0 Then Return r
                Return a.Union.DblMbr.XMin.CompareTo(b.Union.DblMbr.XMin)
            End Function
        End Class
    End Class
End Namespace
