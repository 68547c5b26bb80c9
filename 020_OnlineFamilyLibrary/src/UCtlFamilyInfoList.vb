' This user control shows one page of family list items in a DevExpress grid, with paging buttons
' and a select-all checkbox drawn in the first column header. Callers bind a page of rows through
' DataSource and set DataCount to the total item count, which also refreshes the "current/total 页"
' label. The previous and next buttons only move PageIndex and raise an event carrying the new
' index; the control loads no data itself, so handlers must bind the matching page. The header
' paint handler stores the header rectangle and column that the MouseUp handler later hit-tests,
' and the column Tag ("1" or "0") holds the select-all state that both handlers share.
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraGrid.Views.Grid

Public Class UCtlFamilyInfoList
    ''' <summary>
    ''' 上一页事件
    ''' </summary>
    ''' <param name="pageIndex"></param>
    Public Event PreviousPageEvent(ByVal pageIndex As Integer)
    ''' <summary>
    ''' 下一页事件
    ''' </summary>
    ''' <param name="pageIndex"></param>
    Public Event NextPageEvent(ByVal pageIndex As Integer)
    Private _listData As List(Of FamilyListItemModel)
    ''' <summary>
    ''' 数据源
    ''' </summary>
    ''' <returns></returns>
    Public Property DataSource() As List(Of FamilyListItemModel)
        Get
            Return _listData
        End Get
        Set(ByVal value As List(Of FamilyListItemModel))
            _listData = value
            ' The grid binds to the same list instance the property returns, so callers that edit
            ' that list in place must call RefreshData afterwards.
            Me.GridControl1.DataSource = _listData
            Me.GridView1.RefreshData()
        End Set
    End Property
    ''' <summary>
    ''' 刷新数据
    ''' </summary>
    Public Sub RefreshData()
        ' A List(Of T) raises no change notifications, so the grid shows edits to items only after
        ' this re-read.
        GridView1.RefreshData()
    End Sub
    ''' <summary>
    ''' 当前页索引
    ''' </summary>
    ''' <returns></returns>
    Public Property PageIndex() As Integer = 1

    ''' <summary>
    ''' 每页数量
    ''' </summary>
    ''' <returns></returns>
    Public Property PageSize() As Integer = 6

    Private _dataCount As Integer = 0
    ''' <summary>
    ''' 数据总数
    ''' </summary>
    ''' <returns></returns>
    Public Property DataCount() As Integer
        Get
            Return _dataCount
        End Get
        Set(ByVal value As Integer)
            _dataCount = value
            '更新分页信息显示
            PageInfoShow()
        End Set
    End Property
    Private _isHidePageButton As Boolean = False
    ''' <summary>
    ''' 是否隐藏分页按钮
    ''' </summary>
    ''' <returns></returns>
    Public Property IsHidePageButton() As Boolean
        Get
            Return _isHidePageButton
        End Get
        Set(ByVal value As Boolean)
            _isHidePageButton = value
            ' Collapsing the second panel hides the whole paging area.
            Me.SplitContainer1.Panel2Collapsed = _isHidePageButton
        End Set
    End Property
    ''' <summary>
    ''' 更新分页信息显示
    ''' </summary>
    Private Sub PageInfoShow()
        '总页数
        Dim totalPage As Integer = Math.Ceiling(CDbl(Me.DataCount) / CDbl(Me.PageSize))
        '更新当前页数
        Me.lbPage.Text = String.Format("{0}/{1}页", Me.PageIndex, totalPage)
    End Sub

    Private Sub btnPreviousPage_Click(sender As Object, e As EventArgs) Handles btnPreviousPage.Click
        '判断上一页码
        If (Me._PageIndex - 1) > 0 Then
            Me._PageIndex = Me._PageIndex - 1

            ' The event fires after the index is updated, so handlers receive the new page; the
            ' label is only refreshed when DataCount is set again.
            RaiseEvent PreviousPageEvent(PageIndex)
        End If
    End Sub

    Private Sub btnNextPage_Click(sender As Object, e As EventArgs) Handles btnNextPage.Click
        '总页数
        Dim totalPage As Integer = Math.Ceiling(CDbl(Me.DataCount) / CDbl(_PageSize))
        '判断下一页码
        If (Me._PageIndex + 1) <= totalPage Then
            Me._PageIndex = Me._PageIndex + 1
            RaiseEvent NextPageEvent(PageIndex)
        End If
    End Sub
    ''' <summary>
    ''' This stays Empty until the first header paint, so MouseUp ignores any clicks made before
    ''' that.
    ''' </summary>
    Dim checkBoxColumnHeaderRect As Rectangle = Rectangle.Empty 'Gets or sets a mouse clicking area over a grid column header.
    Dim checkBoxColumn As DevExpress.XtraGrid.Columns.GridColumn = Nothing ' Gets or sets a column which contains checkbox editors.
    Private richkeAll As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit '点击头部checkbox按钮,设置所有行中的checkbox状态

    Private Sub GridView1_CustomUnboundColumnData(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs) Handles GridView1.CustomUnboundColumnData
    End Sub

    Private Sub UCtlFamilyInfoList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The paging panel is centred once at load time and is not re-centred on resize.
        CenterCtr(Me.panPage, True, True)
        richkeAll = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()


    End Sub
    ''' <summary>
    ''' 选择改变
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CheckItemChanged(sender As Object, e As EventArgs)
        MsgBox(e.ToString())
    End Sub
    ''' <summary>
    ''' 控件在父容器中居中
    ''' </summary>
    ''' <param name="ctr"></param>
    ''' <param name="isLR"></param>
    ''' <param name="isUD"></param>
    ''' <returns></returns>
    Private Function CenterCtr(ByVal ctr As Control, ByVal isLR As Boolean, ByVal isUD As Boolean) As Boolean
        Dim p As Control = ctr.Parent
        ' The halves are Doubles that are implicitly converted to Integer, for example (101 - 50)
        ' / 2 = 25.5 becomes 26; ctr must already have a parent.
        Dim x As Integer = If(isLR, (p.Width - ctr.Width) / 2.0R, ctr.Location.X)
        Dim y As Integer = If(isUD, (p.Height - ctr.Height) / 2.0R, ctr.Location.Y)
        ctr.Location = New Point(x, y)
        Return True
    End Function

    Private Sub gridView1_CustomDrawColumnHeader(ByVal sender As Object, ByVal e As ColumnHeaderCustomDrawEventArgs) Handles GridView1.CustomDrawColumnHeader
        ' Only the column at absolute index 0 gets the select-all checkbox.
        If e.Column IsNot Nothing AndAlso e.Column.AbsoluteIndex = 0 Then
            checkBoxColumnHeaderRect = e.Bounds

            checkBoxColumn = e.Column
            checkBoxColumn.ColumnEdit = richkeAll

            ' The default header is painted first, and the checkbox is then drawn over it.
            e.Painter.DrawObject(e.Info)

            ' This centres the glyph in the header, for example a 60-wide header and a 14-wide
            ' glyph give X + 23.
            Dim checkPoint As New Point(e.Bounds.X + CInt(((e.Bounds.Width - CheckBoxRenderer.GetGlyphSize(e.Graphics, _
            CheckBoxState.UncheckedNormal).Width) * 0.5)), e.Bounds.Y + CInt(((e.Bounds.Height _
            - CheckBoxRenderer.GetGlyphSize(e.Graphics, CheckBoxState.UncheckedNormal).Height) * 0.5)))

            Dim state As CheckBoxState
            ' A Tag of "1" marks that all rows were last set to checked.
            If e.Column.Tag IsNot Nothing AndAlso e.Column.Tag.ToString() = "1" Then
                state = CheckBoxState.CheckedPressed
            Else
                state = CheckBoxState.UncheckedNormal
            End If
            CheckBoxRenderer.DrawCheckBox(e.Graphics, checkPoint, state)

            ' Marking the event handled stops the grid's default drawing from painting over the
            ' checkbox.
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' 视图点击事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub gridView1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GridView1.MouseUp
        If checkBoxColumnHeaderRect <> Rectangle.Empty Then ' Invoke checkBoxColumn resetting, if this header has a checkbox.
            'Click on checkbox if mouse cursor is in the grid column header and not grid column cell.
            If e.X > checkBoxColumnHeaderRect.X AndAlso e.X < checkBoxColumnHeaderRect.X + checkBoxColumnHeaderRect.Width AndAlso e.Y > checkBoxColumnHeaderRect.Y AndAlso e.Y < checkBoxColumnHeaderRect.Y + checkBoxColumnHeaderRect.Height Then
                If checkBoxColumn.Tag IsNot Nothing AndAlso checkBoxColumn.Tag.ToString() = "1" Then
                    checkBoxColumn.Tag = "0"
                    ' Each data row of the view gets its IsCheck field written, so the bound items
                    ' need an IsCheck field.
                    For i As Integer = 0 To GridView1.DataRowCount - 1
                        GridView1.SetRowCellValue(i, "IsCheck", False)
                    Next
                Else
                    checkBoxColumn.Tag = "1"
                    For i As Integer = 0 To GridView1.DataRowCount - 1
                        GridView1.SetRowCellValue(i, "IsCheck", True)
                    Next
                End If
                ' Invalidating the header makes the paint handler redraw it with the new Tag
                ' state.
                GridView1.InvalidateColumnHeader(checkBoxColumn)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 参数设置
    ''' </summary>
    ''' <param name="e"></param>
    ''' <param name="chk"></param>
    Public Shared Sub DrawCheckBox(ByVal e As ColumnHeaderCustomDrawEventArgs, ByVal chk As Boolean)
        ' The helper returns without drawing when the column's editor is not a check editor.
        Dim edit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(e.Column.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        If edit Is Nothing Then
            Return
        End If
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = e.Bounds
        Dim info As CheckEditViewInfo = TryCast(edit.CreateViewInfo(), CheckEditViewInfo)
        Dim painter As CheckEditPainter = TryCast(edit.CreatePainter(), CheckEditPainter)
        Dim args As ControlGraphicsInfoArgs
        info.EditValue = chk
        info.Bounds = r
        ' The view info is calculated only after EditValue and Bounds are set, so the layout uses
        ' both.
        info.CalcViewInfo(g)
        args = New ControlGraphicsInfoArgs(info, New GraphicsCache(g), r)
        painter.Draw(args)
        ' The GraphicsCache created for this single draw is disposed here.
        args.Cache.Dispose()

    End Sub

End Class
