' Paints a check box into one grid column's header, ticked only when every data row in that column
' holds a true value. DrawHeaderCheckBox is meant for a header custom-draw event: it paints the
' header, then calls DrawCheckBox with the state that getCheckedCount yields.
Imports System.Drawing
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Public Module SurroundingClass

    Public Sub DrawHeaderCheckBox(ByVal view As GridView, checkItem As RepositoryItemCheckEdit, ByVal fieldName As String, ByVal e As ColumnHeaderCustomDrawEventArgs)
        ' 获取显示checkbox的列
        If e.Column IsNot Nothing AndAlso e.Column.FieldName.Equals(fieldName) Then
            ' 获取列头的具体信息
            DirectCast(e.Info, HeaderObjectInfoArgs).InnerElements.Clear()
            ' 绘制点击列头排序的箭头等
            e.Painter.DrawObject(e.Info)
            ' Check Box绘制到列头，并判断是否被选择
            DrawCheckBox(checkItem, e.Graphics, e.Bounds, getCheckedCount(view, fieldName) = view.DataRowCount)
            ' 将事件标识为已处理，防止重复处理
            e.Handled = True
        End If
    End Sub

    Private Sub DrawCheckBox(checkItem As RepositoryItemCheckEdit, ByVal g As Graphics, ByVal r As Rectangle, ByVal Checked As Boolean)
        ' A new view info and painter come from the repository item on every call, and
        ' CalcViewInfo must run before Draw.
        Dim info As CheckEditViewInfo = TryCast(checkItem.CreateViewInfo(), CheckEditViewInfo)
        Dim painter As CheckEditPainter = TryCast(checkItem.CreatePainter(), CheckEditPainter)
        info.EditValue = Checked
        info.Bounds = r
        info.PaintAppearance.ForeColor = Color.Black
        info.CalcViewInfo(g)
        Dim args As DevExpress.XtraEditors.Drawing.ControlGraphicsInfoArgs = New ControlGraphicsInfoArgs(info, New DevExpress.Utils.Drawing.GraphicsCache(g), r)
        painter.Draw(args)
        args.Cache.Dispose()
    End Sub

    Private Function getCheckedCount(view As GridView, filedName As String) As Integer
        Dim checkedCount As Integer = 0
        For i As Integer = 0 To view.DataRowCount - 1
            Dim check = view.GetRowCellValue(i, view.Columns(filedName))
            If check Is Nothing Then Continue For
            ' Blank values, and values Boolean.TryParse rejects, such as "1", are not counted.
            ' "True" and "true" are counted.
            If String.IsNullOrEmpty(check.ToString.Trim) Then Continue For
            Dim checkb As Boolean = False
            If Boolean.TryParse(check.ToString(), checkb) = True Then
                If checkb = True Then
                    checkedCount = checkedCount + 1
                End If
            End If
        Next
        Return checkedCount
    End Function

End Module
