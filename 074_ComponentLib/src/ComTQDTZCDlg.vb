Imports System.Windows.Forms
Public Class ComTQDTZCDlg
    ''' <summary>
    ''' The sign of type chooses the data source: above zero it is read as an instance item id, and
    ''' zero or below has its absolute value used as a public library item id; SetItemsVal treats
    ''' only negative values as library ids.
    ''' </summary>
    Public type As Integer = 0
    Public id As Integer = 0
    ''' <summary>
    ''' When above zero, and type is also above zero, Loadlay_cpt_property reads the rows from
    ''' lay_Param for this parent id instead of from the instance property table.
    ''' </summary>
    Public id4 As Integer = 0
    ''' <summary>
    ''' Validation flag read by OK_Button_Click; it is set by CheckVal and by content clicks in the
    ''' grid, and starts False, so OK cancels until one of those has run.
    ''' </summary>
    Private IsRight As Boolean = False
    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf ComTQDTZCDlg_Load
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' An unvalidated dialog closes as Cancel and leaves the TQDTZClass arrays untouched.
        If IsRight = False Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If
        '保存值
        If Me.grdComHeight.RowCount = 0 Then Exit Sub
        ' The three arrays are resized to the row count so index i matches grid row i; for
        ' example, two rows give elements 0 and 1 in each array.
        ReDim TQDTZClass.IsPropers(0 To Me.grdComHeight.RowCount - 1)
        ReDim TQDTZClass.ParamNames(0 To Me.grdComHeight.RowCount - 1)
        ReDim TQDTZClass.ParamValues(0 To Me.grdComHeight.RowCount - 1)
        Dim i As Integer = 0
        For i = 0 To Me.grdComHeight.Rows.Count - 1
            ' Grid columns are fixed: 0 holds the property name, 1 the proper flag and 2 the
            ' value.
            TQDTZClass.IsPropers(i) = CInt(grdComHeight.Rows(i).Cells(1).Value)
            TQDTZClass.ParamNames(i) = CStr(grdComHeight.Rows(i).Cells(0).Value)
            TQDTZClass.ParamValues(i) = CStr(grdComHeight.Rows(i).Cells(2).Value)

        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Fills the grid with only the two named properties, as rows of name, flag and value, from one
    ''' of three tables chosen by type and id4.
    ''' </summary>
    Private Sub Loadlay_cpt_property(ByVal id As Integer)
        Dim i As Integer = 0
        Dim strSQL As String = ""
        If Me.type > 0 Then
            Dim rsCom As DataSet = Nothing
            Dim sql As String = ""
            Dim iCount1 As Integer = 0
            If id4 > 0 Then
                ' Layout parameters keep their stored isProper flag; both other sources add rows
                ' with the flag fixed at 1.
                sql = "select isProper,name,value from lay_Param where pid=? and (name='砼强度' or name='备注') order by pid "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(id4)
                If g_db.QueryInterfacePara(sql, rsCom, "构件砼强度调整出错！") = False Then Exit Sub
                If rsCom.Tables(0).Rows.Count = 0 Then Exit Sub
                Me.grdComHeight.Rows.Clear()
                iCount1 = rsCom.Tables(0).Rows.Count
                If iCount1 = 0 Then Exit Sub

                For i = 0 To rsCom.Tables(0).Rows.Count - 1
                    Me.grdComHeight.Rows.Add(rsCom.Tables(0).Rows(i).Item("name"), CInt(rsCom.Tables(0).Rows(i).Item("isProper")), rsCom.Tables(0).Rows(i).Item("value"))
                Next

            Else
                sql = "select name,value from ins_cpt_item_property where pid=? and (name='砼强度' or name='备注') order by id "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Me.type)
                If g_db.QueryInterfacePara(sql, rsCom, "构件高度调整出错！") = False Then Exit Sub
                If rsCom.Tables(0).Rows.Count = 0 Then Exit Sub
                Me.grdComHeight.Rows.Clear()
                iCount1 = rsCom.Tables(0).Rows.Count
                If iCount1 = 0 Then Exit Sub

                For i = 0 To rsCom.Tables(0).Rows.Count - 1
                    Me.grdComHeight.Rows.Add(rsCom.Tables(0).Rows(i).Item("name"), 1, rsCom.Tables(0).Rows(i).Item("value"))
                Next
            End If
        Else
            Dim rsCom As DataSet = Nothing
            '构件库
            strSQL = "select a.name,a.value from pub_cpt_property a ,pub_cpt_item b where b.id=? and b.pid=a.pid and (name='砼强度' or name='备注')"
            g_db.SqlParameters.Clear()
            ' Math.Abs turns a negative library id into the positive key stored in pub_cpt_item.
            g_db.SqlParameters.Add(Math.Abs(Me.type))
            If g_db.QueryInterfacePara(strSQL, rsCom, "") = False Then Exit Sub
            If rsCom.Tables(0).Rows.Count = 0 Then Exit Sub
            For i = 0 To rsCom.Tables(0).Rows.Count - 1
                Me.grdComHeight.Rows.Add(rsCom.Tables(0).Rows(i).Item("name"), 1, rsCom.Tables(0).Rows(i).Item("value"))
            Next
        End If
    End Sub

    Private Sub grdComHeight_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdComHeight.CellDoubleClick
        ' Only a double-click in the flag column refreshes the drop-down list, and it does so for
        ' the current row.
        If Me.grdComHeight.CurrentCell Is Nothing OrElse Me.grdComHeight.CurrentCell.ColumnIndex <> 1 Then Exit Sub
        SetItemsVal(0, 1)
    End Sub
    ''' <summary>
    ''' Returns the first instance property id with the given name under the item in type, or 0 when
    ''' the query fails or finds nothing.
    ''' </summary>
    Private Function GetProid(ByVal name As String) As Integer
        Dim sql As String
        Dim rs As DataSet = Nothing
        '查找属性值
        sql = "select id from ins_cpt_item_property where pid=? and name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Me.type)
        g_db.SqlParameters.Add(name)
        If g_db.QueryInterfacePara(sql, rs, "查询属性id出错") = False Then Return 0
        If rs.Tables(0).Rows.Count = 0 Then Return 0
        GetProid = CInt(rs.Tables(0).Rows(0).Item("id"))
    End Function
    ''' <summary>
    ''' Follows the chain from instance property to instance item, public item, class and public
    ''' property of the same name to get its type dictionary id; 0 means none was found.
    ''' </summary>
    Private Function Getins_cpt_item_propertytypedictid(ByVal proid As Integer, ByVal name As String) As Integer
        Dim sql As String
        Dim rs As DataSet = Nothing
        '查找对应类型模式id
        sql = "select e.typedictid from ins_cpt_item_property a ,ins_cpt_item b,pub_cpt_item c ,pub_cpt_class d,pub_cpt_property e  where  a.id=? and a.pid=b.id and  b.pub_id=c.id and c.pid=d.id and d.id=e.pid and e.name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(proid)
        g_db.SqlParameters.Add(name)
        If g_db.QueryInterfacePara(sql, rs, "查询实例属性下拉类型出错！") = False Then Return 0
        If rs.Tables(0).Rows.Count = 0 Then Return 0
        Getins_cpt_item_propertytypedictid = CInt(rs.Tables(0).Rows(0).Item(0))
    End Function
    ''' <summary>
    ''' Library counterpart of the lookup above, going straight from the public item to its property
    ''' by name.
    ''' </summary>
    Private Function Getpub_cpt_item_propertytypedictid(ByVal name As String) As Integer
        Dim sql As String
        Dim rs As DataSet = Nothing
        '查找对应类型模式id
        sql = "select b.typedictid from pub_cpt_item a ,pub_cpt_property b  where  a.id=? and a.pid=b.pid and b.name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Math.Abs(Me.type))
        g_db.SqlParameters.Add(name)
        If g_db.QueryInterfacePara(sql, rs, "查询实例属性下拉类型出错！") = False Then Return 0
        If rs.Tables(0).Rows.Count = 0 Then Return 0
        Getpub_cpt_item_propertytypedictid = CInt(rs.Tables(0).Rows(0).Item(0))
    End Function
    ''' <summary>
    ''' Rebuilds gcmbObj with the allowed values for the current row's property, in dictionary id
    ''' order; when no type id is found the list is left as it was.
    ''' </summary>
    Private Sub SetItemsVal(ByVal row As Integer, ByVal col As Integer)
        Dim typeid As Integer = 0
        If Me.type < 0 Then
            typeid = Getpub_cpt_item_propertytypedictid(CStr(grdComHeight.CurrentRow.Cells(0).Value))
            If typeid = 0 Then Exit Sub
        Else
            Dim proid As Integer = GetProid(CStr(grdComHeight.CurrentRow.Cells(0).Value))
            typeid = Getins_cpt_item_propertytypedictid(proid, CStr(grdComHeight.CurrentRow.Cells(0).Value))
            If typeid = 0 Then Exit Sub
        End If
        '将grd的下拉清空
        Me.gcmbObj.Items.Clear()
        Dim rsType As DataSet = Nothing
        Dim sql As String
        '根据模式id得到模式值
        sql = "select type_value from prj_type_dict where type_no=? order by id"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(typeid)
        ' The return value is not checked here; a failed query is caught by the Nothing test
        ' below.
        g_db.QueryInterfacePara(sql, rsType, "查询类型下拉出错！")
        '根据模式值填充列表
        If rsType Is Nothing OrElse rsType.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        For i = 0 To rsType.Tables(0).Rows.Count - 1
            Me.gcmbObj.Items.Add(rsType.Tables(0).Rows(i).Item("type_value"))
        Next i
    End Sub

    ''' <summary>
    ''' Numeric text is always accepted; other text is accepted when there is no option list or when
    ''' it exactly matches an item, so with items A and B the value B passes and C shows a message
    ''' and clears IsRight.
    ''' </summary>
    Public Sub CheckVal(ByVal row As Integer, ByVal col As Integer, ByVal strVal As String, ByRef cancel As Boolean)
       
        If Not (IsNumeric(strVal)) Then
            If Me.gcmbObj Is Nothing OrElse Me.gcmbObj.Items.Count = 0 Then
                IsRight = True
                Return
            End If
            Dim i1 As Integer = 0
            For i1 = 0 To Me.gcmbObj.Items.Count - 1
                If CStr(gcmbObj.Items(i1)) = (strVal) Then '找到匹配的
                    IsRight = True
                    Return

                End If
            Next i1
            MsgBox("输入不合法")
            IsRight = False
            Return
        End If
        IsRight = True
    End Sub

    Private Sub grdComHeight_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdComHeight.CellContentClick
        ' Any content click on a data row outside column 0 sets IsRight to True, whatever the
        ' edited checkbox value.
        If e.ColumnIndex > 0 And e.RowIndex <> -1 Then
            If CBool(grdComHeight.Rows(e.RowIndex).Cells(1).EditedFormattedValue) Then
                IsRight = True
            Else
                IsRight = True
            End If
        End If
    End Sub
End Class
