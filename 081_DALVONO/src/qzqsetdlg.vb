''' <summary>
''' Edits the list of values stored under type number 16 in g_Projectdb's prj_type_dict table, shown
''' in gridqzqcz as a sequence column and a value column. Load fills the grid from type 16 with a
''' numbering guard active. OK deletes and rewrites the rows of types 16 and 19 from the same grid,
''' so both types end up with identical lists. Cancel closes without writing anything.
''' </summary>
Public Class qzqsetdlg

    Public Sub New()
        MyBase.New()

        '此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

#Region " 启用/禁用窗口上的按钮 "

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Type 19 is never loaded but is overwritten here with the type-16 grid contents. Any
        ' type-19 values not present in the grid are lost.
        Saveprj_type_dict(16)
        Saveprj_type_dict(19)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region
    ''' <summary>
    ''' IsLoad stays True while Load adds rows one at a time, so RowsAdded does not renumber during
    ''' loading.
    ''' </summary>
    Private IsLoad As Boolean = False
    Private Sub gridqzqcz_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles gridqzqcz.RowsAdded
        If IsLoad = True Then
            Exit Sub
        End If
        If gridqzqcz.RowCount >= 1 Then
            Dim i As Integer
            ' The loop stops before the final row. Example: with 4 rows, rows 0 to 2 get the
            ' numbers 1, 2 and 3.
            For i = 0 To gridqzqcz.RowCount - 2

                gridqzqcz.Rows(i).Cells(0).Value = CStr(i + 1)
            Next
        End If
    End Sub

    Private Sub qzqsetdlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IsLoad = True
        Loadprj_type_dict(16)
        IsLoad = False
    End Sub
    Private Sub Loadprj_type_dict(ByVal typeno As Integer)
        ' Clearing first prevents a reload from appending duplicates.
        gridqzqcz.Rows.Clear()

        Dim kk As Integer
        Dim prj_type_dict As DataSet = Nothing
        Dim sqlstr As String = "select type_value from  prj_type_dict where type_no=?"
        ' g_Projectdb's parameter list is shared, so it is cleared before the one parameter for
        ' the "?" placeholder is added.
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(typeno, Nothing, Nothing, Nothing)
        g_Projectdb.QueryInterfacePara(sqlstr, prj_type_dict, "")
        ' If no rows are returned, the grid is left empty.
        If prj_type_dict.Tables(0).Rows.Count = 0 Then
            Exit Sub
        Else
            ' kk counts only the rows actually added. The values "A", "", "B" are therefore shown
            ' as 1 and 2, with no gap.
            kk = 1
            For i As Integer = 0 To prj_type_dict.Tables(0).Rows.Count - 1
                If CStr(prj_type_dict.Tables(0).Rows(i).Item(0)) = "" Then
                    Continue For
                End If
                gridqzqcz.Rows.Add(kk, CStr(prj_type_dict.Tables(0).Rows(i).Item(0)))
                kk = kk + 1


            Next


        End If

    End Sub
    Private Sub Saveprj_type_dict(ByVal typeno As Integer)

        Dim sqlstr As String

        ' The whole set for this type is deleted and then reinserted, so rows removed in the grid
        ' disappear from the table.
        sqlstr = "delete from prj_type_dict where type_no=?"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(typeno, Nothing, Nothing, Nothing)
        g_Projectdb.ExecSQLPara(sqlstr, True, "", CommandType.Text)
        sqlstr = "insert into prj_type_dict values(?,?,?)"

        ' Like RowsAdded, this skips the grid's final row.
        For i As Integer = 0 To gridqzqcz.Rows.Count - 2

            If CStr(gridqzqcz.Rows(i).Cells(1).Value) = "" Then
                Continue For
            End If

            g_Projectdb.SqlParameters.Clear()
            ' The sequence value is the grid position plus one, not the displayed number. Blank
            ' rows therefore leave gaps: rows "A", "", "B" are stored as 1 and 3. Because the
            ' INSERT has no column list, the parameters bind in table column order.
            g_Projectdb.SqlParameters.Add(i + 1, Nothing, Nothing, Nothing)
            g_Projectdb.SqlParameters.Add(typeno, Nothing, Nothing, Nothing)
            g_Projectdb.SqlParameters.Add(gridqzqcz.Rows(i).Cells(1).Value, Nothing, Nothing, Nothing)
            g_Projectdb.ExecSQLPara(sqlstr, True, "", CommandType.Text)

        Next
    End Sub

End Class
