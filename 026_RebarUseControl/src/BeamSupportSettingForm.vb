' Lets the user edit, per component class, which beam support names make up the stored default
' list, keeping the class grid, two side-by-side lists and the pub_cpt_GridSetting table in step.
' On load, a reference copy of that table is read from a separate database file into _MainDt. The
' editable copy is read through SqlPublicModule.g_db into the class grid, and the support XML is
' indexed into Supportdic by component type. Focusing a class row splits its candidate supports
' into a chosen list (gcFormula) and a remaining list (GridControl2); the move buttons shift names
' between them and write the joined list back with an UPDATE at once. The restore button copies
' the reference rows over the editable table and reloads, and the draw handlers colour whatever
' differs from the reference copy.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports RebarEngine

Public Class BeamSupportSettingForm

    ''' <summary>
    ''' Maps the 构件类型 attribute of each element under the XML's checks node to that element; rebuilt
    ''' by GirderSupportCol and looked up by className when a class row gets focus.
    ''' </summary>
    Public Supportdic As New Dictionary(Of String, Xml.XmlElement)
    ''' <summary>
    ''' Separate database file holding the reference copy of pub_cpt_GridSetting, read into _MainDt
    ''' and copied over the editable table by the restore button.
    ''' </summary>
    Dim mdbPath As String = PubModule.CalDoc.SysPath & "\Data\Default\MainDB.cxt"
    Dim MainDb As New SqlDB.DbClass
    Dim adr As String
    ''' <summary>
    ''' Reference rows loaded from mdbPath: column 0 is the class name and column 1 the
    ''' comma-separated default list, compared with the edited values by the three CustomDrawCell
    ''' handlers.
    ''' </summary>
    Dim _MainDt As DataSet  '数据
#Region "窗体加载加载"
    Private Sub NewGridSetting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MainDb = New SqlDB.DbClass
        MainDb.DbLogin(mdbPath, "<DB_PASSWORD>")
        Dim sql As String = "select * from pub_cpt_GridSetting"
        _MainDt = New DataSet
        MainDb.QueryInterfacePara(sql, _MainDt, "")

        ' LoadData binds the class grid, whose cell drawing reads _MainDt, so the reference
        ' snapshot is taken first.
        Call LoadData()
    End Sub
    ''' <summary>
    ''' 加载数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadData()
        '设置皮肤
        BaseControlLib.ControlHelper.AppearanceSetting.SetGridViewAppearance(Of GridView)(Me.gvformula)
        BaseControlLib.ControlHelper.AppearanceSetting.SetGridViewAppearance(Of GridView)(Me.GvDefalutformula)
        '读取梁支座设置
        Call GirderSupportCol()
        BaseControlLib.ControlHelper.AppearanceSetting.SetGridViewAppearance(Of GridView)(Me.gvGridSetting)
        Dim dt As DataTable
        '获取自动适配的格式设置表
        Dim ds As DataSet = Nothing
        Dim Sql As String = "select * from pub_cpt_GridSetting"
        ' Reads the editable table through the shared g_db connection rather than MainDb; the loop
        ' below reads ds.Tables(0), so it relies on this call supplying the DataSet.
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(Sql, ds)

        dt = New DataTable
        dt.Columns.Add("className", GetType(String))
        dt.Columns.Add("defaultName", GetType(String))
        dt.Columns.Add("canName", GetType(String))

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim row As DataRow = dt.NewRow()
            row(0) = ds.Tables(0).Rows(i)(0).ToString
            ' Stored lists are comma-separated, but the grid shows them joined with the full-width
            ' '；', which the move handlers append with and turn back into ',' before writing. E.g.
            ' 'A,B' is shown as 'A；B'.
            row(1) = ds.Tables(0).Rows(i)(1).ToString.Replace(",", "；")
            row(2) = ds.Tables(0).Rows(i)(2)
            dt.Rows.Add(row)
        Next
        Me.GridControl1.DataSource = dt
    End Sub

    Sub GirderSupportCol()
        Dim clas As New ProjectXmlAndImge.docConfigLib
        Supportdic = New Dictionary(Of String, Xml.XmlElement)
        ' If loading yields Nothing, Supportdic stays empty, so every focused class shows two
        ' empty lists.
        Dim _Path As String = CalDoc.SysPath & "GjConfig\梁支座设置.XML"
        Try
            Dim xmlDoc As Xml.XmlDocument = clas.loadXml(_Path)
            If xmlDoc Is Nothing Then
                Exit Sub
            End If
            Dim roots As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("root")
            If roots IsNot Nothing AndAlso roots.Count > 0 Then
                ' The first root element's Describe attribute, wrapped by
                ' ExpressValueUtility.StringWrap, becomes the explanatory label text.
                Label1.Text = ExpressValueUtility.StringWrap(CType(roots.Item(0), Xml.XmlElement).GetAttribute("Describe"))
            End If
            Dim las As Xml.XmlNode = xmlDoc.SelectSingleNode("//checks")
            If las Is Nothing Then Exit Sub
            ' Only the first checks node is read; when two children share a 构件类型 value the first
            ' one wins and later ones are ignored.
            For Each ele As Xml.XmlElement In las.ChildNodes
                Dim level As String = ele.GetAttribute("构件类型")
                If Not Supportdic.ContainsKey(level) Then
                    Supportdic.Add(level, ele)
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "显示构件信息"
    ''' <summary>
    ''' Fills the two side lists for the focused class: candidates come from the 默认支座 attribute of
    ''' the matching XML element, and each goes to one side or the other depending on whether the
    ''' row's current defaultName contains it.
    ''' </summary>
    Private Sub gvGridSetting_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles gvGridSetting.FocusedRowChanged
        Dim row As DataRow = Me.gvGridSetting.GetDataRow(Me.gvGridSetting.FocusedRowHandle)
        If row Is Nothing Then
            Exit Sub
        End If
        Dim name As String = row("className").ToString()
        ' A class with no XML element gets both lists cleared rather than keeping the previous
        ' class's entries.
        If Not Supportdic.ContainsKey(name) Then
            Me.gcFormula.DataSource = Nothing
            Me.GridControl2.DataSource = Nothing
            Exit Sub
        End If
        Dim ele As Xml.XmlElement = Supportdic.Item(name)
        ' Spaces are dropped and both full-width separators become ',', so 'A， B；C' becomes [A, B,
        ' C].
        Dim defaultlist As List(Of String) = row("defaultName").ToString.Replace(" ", "").Replace("，", ",").Replace("；", ",").Split(",").ToList()
        ' Candidates are separated by '、', may end with '。' and may use full-width brackets, which
        ' become ASCII ones, the same form btnDel and btnAllDel give the stored list before
        ' comparing.
        Dim canList As List(Of String) = ele.GetAttribute("默认支座").Replace("。", "").Replace(" ", "").Replace("（", "(").Replace("）", ")").Split("、").ToList()
        Me.RepositoryItemCheckedComboBoxEdit1.Items.Clear()
        Dim checkitems As New List(Of DevExpress.XtraEditors.Controls.CheckedListBoxItem)
        Dim dt As New DataTable
        dt.Columns.Add("value", GetType(String))
        Dim dt2 As New DataTable
        dt2.Columns.Add("value", GetType(String))
        For Each item As String In canList
            If item = "" Then
                Continue For
            End If
            ' Candidates already in the stored list go to dt2 (bound to gcFormula), the rest to dt
            ' (bound to GridControl2). Stored names absent from the XML appear on neither side.
            If defaultlist.Contains(item) Then

                Dim row3 As DataRow = dt2.NewRow
                row3.Item(0) = item
                dt2.Rows.Add(row3)
            Else
                Dim row2 As DataRow = dt.NewRow
                row2.Item(0) = item
                dt.Rows.Add(row2)
            End If

        Next
        Me.gcFormula.DataSource = dt2
        Me.GridControl2.DataSource = dt

        Me.RepositoryItemCheckedComboBoxEdit1.Items.AddRange(checkitems.ToArray())
    End Sub

    ''' <summary>
    ''' 添加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' Needs a focused class row and a focused row in the candidate view; otherwise nothing is
        ' moved or saved.
        If Me.gvGridSetting.FocusedRowHandle < 0 Then
            Exit Sub
        End If
        If Me.GvDefalutformula.FocusedRowHandle < 0 Then
            Exit Sub
        End If
        '创建新的数据
        Dim dt As New DataTable
        dt.Columns.Add("value", GetType(String))
        ' The chosen list is rebuilt: current gvformula rows are copied first, the selected
        ' candidate rows are appended, and the new table replaces gcFormula's source.
        For i As Integer = 0 To Me.gvformula.RowCount - 1
            Dim r = Me.gvformula.GetDataRow(i)
            Dim row1 As DataRow = dt.NewRow
            row1("value") = r("value")
            dt.Rows.Add(row1)
        Next
        '获取当前行数据
        Dim index As Integer = Me.gvGridSetting.FocusedRowHandle
        Dim row As DataRow = Me.gvGridSetting.GetDataRow(index)
        ' Starts from the row's '；'-joined text; each moved name is appended with '；', so 'A；B'
        ' plus selected C gives 'A；B；C'.
        Dim strformula As String = row("defaultName").ToString.Replace(vbLf, "")
        Dim index2() = Me.GvDefalutformula.GetSelectedRows()

        For Each i As Integer In index2
            Dim row2 As DataRow = Me.GvDefalutformula.GetDataRow(i)
            If row2 Is Nothing Then
                Exit Sub
            End If
            Dim formu As String = row2("value")
            adr = formu
            Dim row1 As DataRow = dt.NewRow
            row1("value") = formu
            dt.Rows.Add(row1)
            If strformula IsNot Nothing AndAlso strformula <> "" Then
                strformula &= "；" & formu
            Else
                strformula &= formu
            End If
        Next
        ' The selected candidate rows are deleted only after all of them were read by handle
        ' above.
        Me.GvDefalutformula.DeleteSelectedRows()
        Me.gcFormula.DataSource = dt
        row("defaultName") = strformula
        Dim ClassName As String = row(0).ToString()
        ' The grid row keeps the '；' form, while the UPDATE stores ',' and doubles single quotes:
        ' 'A；B；C' is stored as 'A,B,C'.
        Dim updatesql As String = "update pub_cpt_GridSetting set defaultName='" & strformula.Replace("；", ",").Replace("'", "''") & "' where className='" & ClassName.Replace("'", "''") & "'"
        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(updatesql, True, "", CommandType.Text)
    End Sub

    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        If Me.gvGridSetting.FocusedRowHandle < 0 Then
            Exit Sub
        End If
        ' Needs a focused class row and a focused row in the chosen view.
        If Me.gvformula.FocusedRowHandle < 0 Then
            Exit Sub
        End If
        '创建新的数据
        Dim dt As New DataTable
        dt.Columns.Add("value", GetType(String))
        ' Mirror of btnAdd: the remaining list is rebuilt from its current rows plus the selected
        ' chosen rows, then rebound to GridControl2.
        For i As Integer = 0 To Me.GvDefalutformula.RowCount - 1
            Dim r = Me.GvDefalutformula.GetDataRow(i)
            Dim row1 As DataRow = dt.NewRow
            row1("value") = r("value")
            dt.Rows.Add(row1)
        Next
        '获取当前行数据
        Dim index As Integer = Me.gvGridSetting.FocusedRowHandle
        Dim row As DataRow = Me.gvGridSetting.GetDataRow(index)
        ' Every separator form is folded to ',' and full-width brackets to ASCII before splitting,
        ' so the stored names compare in the same form as the selected names.
        Dim strformula As String = row("defaultName").ToString.Replace(vbLf, "").Replace("，", ",").Replace("；", ",").Replace("（", "(").Replace("）", ")")
        Dim indexes() = Me.gvformula.GetSelectedRows()
        If indexes Is Nothing OrElse indexes.Length = 0 Then
            Exit Sub
        End If
        Dim nameelist As New List(Of String)
        For Each i As Integer In indexes
            Dim row2 As DataRow = Me.gvformula.GetDataRow(i)
            If row2 Is Nothing Then
                Exit Sub
            End If
            Dim formu As String = row2("value")
            Dim row1 As DataRow = dt.NewRow
            row1("value") = formu
            nameelist.Add(formu)
            dt.Rows.Add(row1)
        Next
        Dim newstrformula As String = ""
        If strformula IsNot Nothing AndAlso strformula <> "" Then
            ' Keeps each non-empty stored name not being removed, in original order, joined with
            ' '；'. E.g. 'A；B；C' with B selected gives 'A；C；', trimmed below to 'A；C'.
            Dim strlist As List(Of String) = strformula.Split(",").ToList()
            For Each str As String In strlist
                str = str.Trim
                If str Is Nothing OrElse str = "" Then
                    Continue For
                End If
                If nameelist.Contains(str) Then
                    Continue For
                End If
                newstrformula &= str.Trim & "；"
            Next
        End If

        Me.gvformula.DeleteSelectedRows()
        Me.GridControl2.DataSource = dt
        If newstrformula IsNot Nothing AndAlso newstrformula <> "" Then
            ' Only the trailing '；' left by the loop is stripped; when every name was removed the
            ' result is empty and is written as an empty defaultName.
            newstrformula = newstrformula.Trim("；")
        End If
        row("defaultName") = newstrformula
        Dim ClassName As String = row(0).ToString()
        Dim updatesql As String = "update pub_cpt_GridSetting set defaultName='" & newstrformula.Replace("；", ",").Replace("'", "''") & "' where className='" & ClassName.Replace("'", "''") & "'"
        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(updatesql, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' 全选
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAllAdd_Click(sender As Object, e As EventArgs) Handles btnAllAdd.Click
        If Me.gvGridSetting.FocusedRowHandle < 0 Then
            Exit Sub
        End If
        If Me.GvDefalutformula.FocusedRowHandle < 0 Then
            Exit Sub
        End If
        '创建新的数据
        Dim dt As New DataTable
        dt.Columns.Add("value", GetType(String))
        For i As Integer = 0 To Me.gvformula.RowCount - 1
            Dim r = Me.gvformula.GetDataRow(i)
            Dim row1 As DataRow = dt.NewRow
            row1("value") = r("value")
            dt.Rows.Add(row1)
        Next
        '获取当前行数据
        Dim index As Integer = Me.gvGridSetting.FocusedRowHandle
        Dim row As DataRow = Me.gvGridSetting.GetDataRow(index)
        Dim strformula As String = row("defaultName").ToString.Replace(vbLf, "")

        ' Every candidate row is appended in view order to the chosen table and to the '；'-joined
        ' list; e.g. 'A' plus candidates B and C yields 'A；B；C'.
        For i As Integer = 0 To Me.GvDefalutformula.RowCount - 1
            Dim row2 As DataRow = Me.GvDefalutformula.GetDataRow(i)
            If row2 Is Nothing Then
                Exit Sub
            End If
            Dim formu As String = row2("value")
            Dim row1 As DataRow = dt.NewRow
            row1("value") = formu
            dt.Rows.Add(row1)
            If strformula IsNot Nothing AndAlso strformula <> "" Then
                strformula &= "；" & formu
            Else
                strformula &= formu
            End If
        Next
        Me.GridControl2.DataSource = Nothing
        Me.gcFormula.DataSource = dt
        row("defaultName") = strformula
        Dim ClassName As String = row(0).ToString()
        Dim updatesql As String = "update pub_cpt_GridSetting set defaultName='" & strformula.Replace("；", ",").Replace("'", "''") & "' where className='" & ClassName.Replace("'", "''") & "'"
        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(updatesql, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' 全删
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnAllDel_Click(sender As Object, e As EventArgs) Handles btnAllDel.Click
        If Me.gvGridSetting.FocusedRowHandle < 0 Then
            Exit Sub
        End If
        If Me.gvformula.FocusedRowHandle < 0 Then
            Exit Sub
        End If
        '创建新的数据
        Dim dt As New DataTable
        dt.Columns.Add("value", GetType(String))
        For i As Integer = 0 To Me.GvDefalutformula.RowCount - 1
            Dim r = Me.GvDefalutformula.GetDataRow(i)
            Dim row1 As DataRow = dt.NewRow
            row1("value") = r("value")
            dt.Rows.Add(row1)
        Next
        '获取当前行数据
        Dim index As Integer = Me.gvGridSetting.FocusedRowHandle
        Dim row As DataRow = Me.gvGridSetting.GetDataRow(index)
        ' Normalised to ',' as in btnDel so each stored name can be compared with the chosen rows
        ' being removed.
        Dim strformula As String = row("defaultName").ToString.Replace(vbLf, "").Replace("（", "(").Replace("）", ")").Replace("，", ",").Replace("；", ",")

        Dim indexList As New List(Of String)
        For i As Integer = 0 To Me.gvformula.RowCount - 1
            Dim row2 As DataRow = Me.gvformula.GetDataRow(i)
            If row2 Is Nothing Then
                Exit Sub
            End If
            Dim formu As String = row2("value")
            Dim row1 As DataRow = dt.NewRow
            row1("value") = formu
            indexList.Add(formu)
            dt.Rows.Add(row1)
        Next
        Dim newstrformula As String = ""
        If strformula IsNot Nothing AndAlso strformula <> "" Then
            Dim strlist As List(Of String) = strformula.Split(",").ToList()
            For Each str As String In strlist
                str = str.Trim
                If str Is Nothing OrElse str = "" Then
                    Continue For
                End If
                If indexList.Contains(str) Then
                    Continue For
                End If
                ' Kept names are joined with ',' here, and that text goes into both the grid row
                ' and the UPDATE unchanged. Stored names with no row in the chosen view survive,
                ' e.g. 'A,X' with only A shown leaves 'X'.
                newstrformula &= str.Trim & ","
            Next
        End If

        Me.gcFormula.DataSource = Nothing
        Me.GridControl2.DataSource = dt
        If newstrformula IsNot Nothing AndAlso newstrformula <> "" Then
            newstrformula = newstrformula.Trim(",")
        End If
        row("defaultName") = newstrformula
        Dim ClassName As String = row(0).ToString()
        Dim updatesql As String = "update pub_cpt_GridSetting set defaultName='" & newstrformula.Replace("'", "''") & "' where className='" & ClassName.Replace("'", "''") & "'"
        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(updatesql, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' 恢复默认
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '删除所有数据
        Dim sql As String = "delete from pub_cpt_GridSetting"
        ' The editable table is emptied first and then refilled row by row from the reference
        ' database, so afterwards it holds the reference rows.
        SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)

        sql = "select * from pub_cpt_GridSetting"
        Dim ds As New DataSet
        ' Reads the reference copy through MainDb, the connection opened on mdbPath at load time.
        MainDb.QueryInterfacePara(sql, ds, "")

        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For Each row As DataRow In ds.Tables(0).Rows
                ' Inserts follow the table's column order, taking the first three reference
                ' columns by position and doubling single quotes in each value.
                sql = "insert into pub_cpt_GridSetting values('" & row(0).ToString().Replace("'", "''") & "','" & row(1).ToString().Replace("'", "''") & "','" & row(2).ToString().Replace("'", "''") & "')"
                SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next
        End If
        '重新加载
        NewGridSetting_Load(Nothing, Nothing)

        '设置为默认之后，更新数据
        gvGridSetting_FocusedRowChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Colours red each chosen name that the reference row for the focused class does not list,
    ''' i.e. a support added beyond the defaults.
    ''' </summary>
    Private Sub gvformula_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles gvformula.CustomDrawCell
        Dim row As DataRow = Me.gvGridSetting.GetDataRow(Me.gvGridSetting.FocusedRowHandle)

        Dim num As Integer = 0
        ' Linear search for the focused className in _MainDt; num ends as the matching row index,
        ' or equals the row count when none matches.
        For i As Integer = 0 To _MainDt.Tables(0).Rows.Count - 1
            Dim str As String = row("className").ToString()
            Dim str1 As String = _MainDt.Tables(0).Rows(i)(0).ToString()
            If str = str1 Then
                Exit For
            Else
                num += 1
            End If
        Next

        ' Without a reference row there is nothing to compare, so the cell keeps its normal
        ' colour.
        If num >= _MainDt.Tables(0).Rows.Count Then Exit Sub
        Dim orilist As List(Of String) = _MainDt.Tables(0).Rows(num)(1).ToString.Replace(" ", "").Replace("，", ",").Replace("；", ",").Split(",").ToList()
        Dim defaultlist As List(Of String) = row("defaultName").ToString.Replace(" ", "").Replace("，", ",").Replace("；", ",").Split(",").ToList()

        For Each item As String In defaultlist
            ' Both lists are normalised the same way; a cell is red when its text is in the
            ' current list but not the reference list. E.g. reference 'A,B', current 'A；C': C is
            ' red, A is not.
            If Not orilist.Contains(item) AndAlso e.DisplayText = item Then
                e.Appearance.ForeColor = System.Drawing.Color.Red
            End If
        Next

    End Sub

    ''' <summary>
    ''' Colours red each remaining candidate that the reference row lists as a default, i.e. a
    ''' default taken off the chosen side.
    ''' </summary>
    Private Sub GvDefalutformula_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles GvDefalutformula.CustomDrawCell
        Dim row As DataRow = Me.gvGridSetting.GetDataRow(Me.gvGridSetting.FocusedRowHandle)

        Dim num As Integer = 0
        For i As Integer = 0 To _MainDt.Tables(0).Rows.Count - 1
            Dim str As String = row("className").ToString()
            Dim str1 As String = _MainDt.Tables(0).Rows(i)(0).ToString()
            If str = str1 Then
                Exit For
            Else
                num += 1
            End If
        Next
        If num >= _MainDt.Tables(0).Rows.Count Then Exit Sub
        Dim defaultlist As List(Of String) = _MainDt.Tables(0).Rows(num)(1).ToString.Replace(" ", "").Replace("，", ",").Replace("；", ",").Split(",").ToList()

        For Each item As String In defaultlist
            ' E.g. reference 'A,B' with B moved back to the candidates: the B cell turns red.
            If e.DisplayText = item Then
                e.Appearance.ForeColor = System.Drawing.Color.Red
            End If
        Next

    End Sub

    ''' <summary>
    ''' Gives a class row's list cell a red background when its displayed list is not the same set
    ''' as the reference list for that class.
    ''' </summary>
    Private Sub gvGridSetting_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles gvGridSetting.CustomDrawCell

        ' Only the list column is checked; GridColumn1 supplies the class name used to find the
        ' reference row.
        If Not e.Column.Equals(Me.GridColumn2) Then
            Exit Sub
        End If

        Dim des As String = e.DisplayText

        For i As Integer = 0 To _MainDt.Tables(0).Rows.Count - 1
            Dim name As String = _MainDt.Tables(0).Rows(i)(0).ToString()
            Dim name2 As String = Me.gvGridSetting.GetRowCellDisplayText(e.RowHandle, Me.GridColumn1)
            If name = name2 Then
                ' The reference text is split on ',' and the displayed text on '；', matching how
                ' LoadData converts one into the other; neither side gets any other normalising
                ' here.
                Dim checklist As List(Of String) = _MainDt.Tables(0).Rows(i)(1).ToString().Split(",").ToList()
                Dim defaultlist As List(Of String) = e.DisplayText.Split("；").ToList()
                Dim isright As Boolean = False
                ' Different counts turn red at once; with equal counts the cell is red only when a
                ' displayed name is missing from the reference, so order does not matter. E.g.
                ' reference 'A,B' with 'B；A' stays plain, 'A；C' turns red.
                If checklist.Count = defaultlist.Count Then
                    For Each item As String In defaultlist
                        If checklist.Contains(item) Then

                        Else
                            isright = True
                        End If
                    Next
                    If isright Then e.Appearance.BackColor = System.Drawing.Color.Red
                Else
                    e.Appearance.BackColor = System.Drawing.Color.Red
                End If
                Exit For
            End If
        Next

    End Sub

#End Region


End Class
