''' <summary>
''' Edits the value column of the rows in DetailAddds table 0 whose pid equals qddeid. On OK it
''' writes those values back into DetailAddds and a summary text into Detailds. Load copies the
''' matching rows into a new DataTable bound to GridControl1, so grid edits stay in that copy until
''' OK is pressed. Cancel closes without writing anything. Callers set qddeid, DetailAddds,
''' Detailds, className and countitem before the dialog loads or edits begin.
''' </summary>
Public Class AddZdydlg
    Public qddeid As Integer = 0

    Public BeginValue As String = Nothing

    Public DetailAddds As DataSet = Nothing

    Public Detailds As DataSet = Nothing

    Public countitem As String = ""
    Public className As String = ""

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Updatesys_cpt_item_detail_add()
        Updatepub_cpt_zdy_detail()
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub Adddlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Loadsys_cpt_item_detail_add()
    End Sub

    Private Sub Loadsys_cpt_item_detail_add()
        If DetailAddds Is Nothing Then Return

        If DetailAddds.Tables.Count = 0 Then Return

        If DetailAddds.Tables(0).Rows.Count = 0 Then Return
        ' Only the children of the current item are shown. If DetailAddds is empty, the grid gets
        ' no data source and the OK updates return early.
        Dim childen() As DataRow = DetailAddds.Tables(0).Select("pid=" + qddeid.ToString)
        Dim dt As New DataTable
        For i As Integer = 0 To DetailAddds.Tables(0).Columns.Count - 1
            ' Every column is created as String whatever its source type, so ids and values in the
            ' grid are text from here on.
            dt.Columns.Add(DetailAddds.Tables(0).Columns(i).ColumnName, GetType(String))
        Next
        For Each row As DataRow In childen
            Dim newrow As DataRow = dt.NewRow
            For n As Integer = 0 To row.ItemArray.Length - 1
                newrow(n) = row(n)
            Next
            dt.Rows.Add(newrow)
        Next
        GridControl1.DataSource = dt
        AddHandler dt.ColumnChanging, AddressOf PulibComponentProject.DataTableColumnChanging
    End Sub

    Private Sub Updatesys_cpt_item_detail_add()

        If DetailAddds Is Nothing Then Return

        If DetailAddds.Tables.Count = 0 Then Return

        If DetailAddds.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To GridView1.RowCount - 1
            Dim dataRow As DataRow = GridView1.GetDataRow(i)
            ' The grid's id is text in the copied table, so it goes through CInt to build a
            ' numeric filter against the original table.
            Dim f() As DataRow = DetailAddds.Tables(0).Select("id=" + CInt(dataRow("id").ToString).ToString)
            For Each row As DataRow In f
                row("value") = dataRow("value").ToString
            Next
        Next
    End Sub

    Private Sub Updatepub_cpt_zdy_detail()

        If Detailds Is Nothing Then Return

        If Detailds.Tables.Count = 0 Then Return

        If Detailds.Tables(0).Rows.Count = 0 Then Return
        Dim addstr As String = ""
        For i As Integer = 0 To GridView1.RowCount - 1
            Dim dataRow As DataRow = GridView1.GetDataRow(i)
            ' The filter is the same for every grid row, and addstr keeps growing. After the loop
            ' AddStr holds all rows, e.g. names A and B with values 1 and 2 give "A(1),B(2)".
            Dim f() As DataRow = Detailds.Tables(0).Select("id=" + CInt(qddeid).ToString)
            addstr += dataRow("name").ToString + "(" + dataRow("value").ToString + "),"
            For Each row As DataRow In f
                row("AddStr") = addstr.TrimEnd(",")
            Next
        Next
    End Sub

    Private Sub GridView1_CustomRowCellEditForEditing(ByVal sender As System.Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridView1.CustomRowCellEditForEditing
        If className = "构造柱" Then
            ' This is a substring test against the comma-joined text, not a match against separate
            ' list entries.
            If "构造柱模板,模板超高支撑增加费,模板超高面积".Contains(countitem) Then
                If e.Column.FieldName = "value" Then
                    e.RepositoryItem = RepositoryItemComboBox1
                End If
            End If
        End If
    End Sub
End Class
