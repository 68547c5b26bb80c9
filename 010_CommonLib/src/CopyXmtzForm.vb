' Shows a tickable grid of the rows in a supplied DataTable, leaving out the row whose "qd_no
' qd_name" text equals orginName, and returns the ticked rows. The caller must set orginName
' before the form loads, because Load both filters on it and displays it. OK appends every checked
' grid row to lisDataRow and closes with DialogResult.OK. Cancel closes without adding anything.
' Clicks in the check column copy the focused row's new state to every selected row.
Imports DevExpress.XtraGrid.Views.Grid

Public Class CopyXmtzForm
    Private listData As DataTable

    Public Property orginName As String
    Public Property lisDataRow As New List(Of CopyXmtzData)
    Public Sub New(ByVal listData As DataTable)
        Me.listData = listData
        InitializeComponent()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' TryParse leaves isCheck False when a cell value cannot be parsed, so that row is not
        ' returned.
        For i = 0 To gvAccount.RowCount - 1
            Dim isCheck As Boolean
            Boolean.TryParse(gvAccount.GetRowCellValue(i, gccIsCheck), isCheck)
            If isCheck Then
                lisDataRow.Add(gvAccount.GetRow(i))
            End If
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCannel_Click(sender As Object, e As EventArgs) Handles btnCannel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub CopyXmtzForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Label2.Text = orginName
        Dim lisCopyData As New List(Of CopyXmtzData)
        For i = 0 To listData.Rows.Count - 1
            Dim dr = listData.Rows(i)
            ' For example, qd_no "01" and qd_name "Wall" form "01 Wall", and that row is skipped
            ' only when orginName is exactly that text.
            If (dr("qd_no") & " " & dr("qd_name")).Equals(orginName) Then
                Continue For
            End If
            Dim savData As New CopyXmtzData(dr("qd_no"), dr("qd_name"), dr("qd_dw"))
            lisCopyData.Add(savData)
        Next
        gcAccount.DataSource = lisCopyData
    End Sub

    Private Sub RepositoryItemCheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles RepositoryItemCheckEdit1.CheckedChanged
        ' CloseEditor commits the pending check edit, so the focused row already holds the new
        ' value when it is read.
        gvAccount.CloseEditor()
        Dim rows = gvAccount.GetSelectedRows
        Dim dr As CopyXmtzData = gvAccount.GetRow(gvAccount.FocusedRowHandle)
        For Each row In rows
            Dim rowdr As CopyXmtzData = gvAccount.GetRow(row)
            rowdr.IsCheck = dr.IsCheck
        Next

    End Sub

    Private Sub gvAccount_RowCellClick(sender As Object, e As RowCellClickEventArgs) Handles gvAccount.RowCellClick
        If e.Column.Equals(gccIsCheck) Then
            Dim dr As CopyXmtzData = gvAccount.GetFocusedRow
            ' The focused row is toggled first, and its result is then pushed to all selected
            ' rows. RefreshData redraws the changed checks.
            dr.IsCheck = Not dr.IsCheck

            Dim rows = gvAccount.GetSelectedRows
            Dim drs As CopyXmtzData = gvAccount.GetRow(gvAccount.FocusedRowHandle)

            For Each row In rows
                Dim rowdr As CopyXmtzData = gvAccount.GetRow(row)
                rowdr.IsCheck = drs.IsCheck
            Next
            gvAccount.RefreshData()
        End If
    End Sub

    Private Sub gcAccount_Click(sender As Object, e As EventArgs) Handles gcAccount.Click

    End Sub

    Public Class CopyXmtzData
        Public Property IsCheck As Boolean
        Public Property qd_no As String
        Public Property qd_name As String
        Public Property qd_dw As String
        ''' <summary>
        ''' isCheck defaults to False, so every loaded row starts unticked.
        ''' </summary>
        Public Sub New(ByVal qd_no As String, ByVal qd_name As String, ByVal qd_dw As String, Optional ByVal isCheck As Boolean = False)
            Me.qd_no = qd_no
            Me.qd_name = qd_name
            Me.qd_dw = qd_dw
            Me.IsCheck = isCheck
        End Sub
    End Class
End Class
