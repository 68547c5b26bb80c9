' BaseControlLib.ReportViewer.ReportViewHelper: the grid helper of 032 RebarPort's printers (ReportBaseClass,
' RebarPortClass, GjReportView); absent from the tree, written from those callers with only the members they use.
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid

Namespace ReportViewer

    ''' <summary>
    ''' Reads a report's layout off the grid that shows it: which columns of the report table are printed and in what
    ''' order (the grid's visible columns), each one's share of the width, its band caption (two-row header), whether
    ''' equal cells merge down a column; and keeps the rows that stand for a group heading across all columns.
    ''' </summary>
    Public Class ReportViewHelper
        ''' <summary>The report table the helper was made for.</summary>
        Public ReadOnly dtReportData As DataTable
        Private ReadOnly mView As GridView
        ''' <summary>The table's columns that the grid shows, in the grid's order.</summary>
        Public ReadOnly ListVisibleColumns As New List(Of DataColumn)
        Private ReadOnly mGridColumns As New Dictionary(Of DataColumn, GridColumn)
        Private ReadOnly mMergeRows As New Dictionary(Of DataRow, String)

        Public Sub New(dt As DataTable, gv As GridView)
            dtReportData = dt
            mView = gv
            For Each gc As GridColumn In gv.VisibleColumns
                If Not dt.Columns.Contains(gc.FieldName) Then Continue For
                Dim dc As DataColumn = dt.Columns(gc.FieldName)
                If mGridColumns.ContainsKey(dc) Then Continue For
                dc.Caption = gc.GetCaption()
                ListVisibleColumns.Add(dc)
                mGridColumns.Add(dc, gc)
            Next
        End Sub

        ''' <summary>The grid heads its columns with band captions, so the report prints a two-row header.</summary>
        Public ReadOnly Property IsMixHeader As Boolean
            Get
                If Not TypeOf mView Is BandedGridView Then Return False
                Return ListVisibleColumns.Any(Function(dc) GetParentColumnCaption(dc).Length > 0)
            End Get
        End Property

        ''' <summary>The column's share (0 to 1) of the summed width of the printed columns.</summary>
        Public Function GetColumnPercentWidth(dc As DataColumn) As Double
            Dim total As Double = mGridColumns.Values.Sum(Function(gc) CDbl(gc.Width))
            If total <= 0 OrElse Not mGridColumns.ContainsKey(dc) Then Return 0
            Return mGridColumns(dc).Width / total
        End Function

        ''' <summary>The caption of the band that holds the column; "" when it stands in no band.</summary>
        Public Function GetParentColumnCaption(dc As DataColumn) As String
            If dc Is Nothing OrElse Not mGridColumns.ContainsKey(dc) Then Return ""
            Dim bc = TryCast(mGridColumns(dc), BandedGridColumn)
            If bc Is Nothing OrElse bc.OwnerBand Is Nothing Then Return ""
            Return If(bc.OwnerBand.Caption, "")
        End Function

        ''' <summary>Equal neighbouring cells of this column merge into one (the grid's cell merging).</summary>
        Public Function IsRowMerge(dc As DataColumn) As Boolean
            If dc Is Nothing OrElse Not mGridColumns.ContainsKey(dc) Then Return False
            Return mView.OptionsView.AllowCellMerge AndAlso mGridColumns(dc).OptionsColumn.AllowMerge <> DefaultBoolean.False
        End Function

        ''' <summary>Marks the row as one cell across all columns that shows value (a group heading).</summary>
        Public Sub SetRowAllColumnMerge(dr As DataRow, value As String)
            mMergeRows(dr) = If(value, "")
        End Sub

        Public Function IsRowAllColumnMerge(dr As DataRow) As Boolean
            Return mMergeRows.ContainsKey(dr)
        End Function

        ''' <summary>The text of a row marked by SetRowAllColumnMerge; "" for any other row.</summary>
        Public Function GetRowMergeValue(dr As DataRow) As String
            Dim value As String = ""
            mMergeRows.TryGetValue(dr, value)
            Return value
        End Function
    End Class

End Namespace
