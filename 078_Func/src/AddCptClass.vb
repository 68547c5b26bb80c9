''' <summary>
''' Creates component items in the public component library and in a paper's entry records. It
''' copies the component class's property rows into each new item and offers duplicate checks to run
''' before any insert. AddPubCpt inserts a pub_cpt_item row and its numbered parameters, then copies
''' the class's public properties (ispublic=1). AddInsCpt inserts an ins_cpt_item row, then copies
''' the non-public properties (ispublic=0) of the class behind its pub_id. Every statement goes
''' through the shared g_db object, whose positional SqlParameters list is cleared and refilled in
''' the order of the ? marks before each call.
''' </summary>
Public Class AddCptClass
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '给当前的录入记录增加构件
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Sub AddInsCpt(ByRef ins_id As Integer, ByVal paperid As Integer, ByVal pub_id As Integer)
        '录入ID
        ins_id = DBOperationClass.GetNextins_cpt_item()
        ' The order number comes from the rows of ins_cpt_item for this paperid, so each paper
        ' keeps its own ordering.
        Dim orderid As Integer = DBOperationClass.GetNextOrderid(paperid, "ins_cpt_item")
        ' The row is inserted before the property copy because InsertIns_cpt_item_property takes
        ' only ins_id and looks pub_id up again through GetPubId.
        DBOperationClass.InsertIns_cpt_item(ins_id, paperid, pub_id, orderid)
        '插入构件属性
        InsertIns_cpt_item_property(ins_id)
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '给公共构件库增加构件
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Sub AddPubCpt(ByVal cpt_id As Integer, ByRef pub_id As Integer, ByVal name As String, ByVal descript As String, ByVal graphytype As Integer, ByVal values() As Integer)
        Dim nextorderid As Integer
        ' The new id goes back to the caller through the ByRef pub_id.
        pub_id = DBOperationClass.GetTableNextID("pub_cpt_item")
        ' The order number is counted within the component class cpt_id.
        nextorderid = DBOperationClass.GetNextPub_cpt_itemOrderid(cpt_id)
        DBOperationClass.Insertpub_cpt_item(cpt_id, pub_id, name, descript, graphytype, nextorderid)

        ' If values is Nothing or empty, the item row stays but no parameters are written and no
        ' properties are copied.
        If values Is Nothing = False Then

            If values.Length = 0 Then Exit Sub

            ' Parameters are numbered from 1 and stored as strings, so values {30, 40} give the
            ' rows (pub_id, 1, "30") and (pub_id, 2, "40").
            Dim cnt As Integer = 1
            For i = 0 To values.Length - 1
                DBOperationClass.Insertpub_cpt_item_param(pub_id, cnt, CStr(values(i)))
                cnt = cnt + 1
            Next
            '再向pub_cpt_item_property中插入构件属性
            InsertPub_cpt_item_property(pub_id)
        End If
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '在公共构件增加项时，将公共构件类的属性赋值到公共构件中
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Sub InsertPub_cpt_item_property(ByVal pub_id As Integer)
        '要获得公共构件属性记录,注意提取的记录是公共属性
        Dim ds As DataSet = Nothing
        ' The 1 selects the class's public properties, unlike the 0 used for entry items.
        Getpub_cpt_propertyReCord(pub_id, ds, 1)
        If ds Is Nothing Then Exit Sub

        Dim pro_id As Integer
        Dim sql As String = "insert into pub_cpt_item_property values(?,?,?,?,?)"
        ' The first id is fetched once and then raised by one per row, so a next id of 57 with
        ' three property rows gives 57, 58 and 59.
        pro_id = DBOperationClass.GetTableNextID("pub_cpt_item_property")
        For i = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pub_id)
            g_db.SqlParameters.Add(pro_id)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i).Item("name"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i).Item("value"))
            ' The fifth column is always written as 0 for copied properties.
            g_db.SqlParameters.Add(0)
            '执行插入
            g_db.ExecSQLPara(sql, True, "错误", CommandType.Text)
            pro_id = pro_id + 1
        Next
        '释放资源
        If ds Is Nothing = False Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Finds the class id of the public item through GetCptClassID, then loads that class's
    ''' property rows with the given ispublic flag into ds through the ByRef argument.
    ''' </summary>
    Private Shared Sub Getpub_cpt_propertyReCord(ByVal pub_id As Integer, ByRef ds As DataSet, ByVal ispublic As Integer)
        Dim pid As Integer = DBOperationClass.GetCptClassID(pub_id)
        Dim sql As String = "select * from pub_cpt_property where pid=? and ispublic=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(ispublic)
        '查询
        g_db.QueryInterfacePara(sql, ds, "得公共构件属性记录不成功！")
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '在公共构件增加项到录入构件时，将公共构件的属性赋值到录入构件中
    'ins_id需要添加属性构件的ID，对应ins_item_property中的pid
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Sub InsertIns_cpt_item_property(ByVal ins_id As Integer)

        Dim ds As DataSet = Nothing
        Dim pro_id As Integer
        'ins_item中记录的ID不是公共构件ID
        '通过ins_id在ins_item取pub_id
        Dim pub_id As Integer = DBOperationClass.GetPubId(ins_id)

        ' The 0 selects the non-public property rows of the class behind this item.
        Getpub_cpt_propertyReCord(pub_id, ds, 0)

        If ds Is Nothing Then Exit Sub
        Dim sql As String = "insert into ins_cpt_item_property values(?,?,?,?)"
        ' Property ids are numbered the same way as in InsertPub_cpt_item_property: one fetch,
        ' then one is added for each row.
        pro_id = DBOperationClass.GetNextIns_cpt_item_propertyid
        For i = 0 To ds.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(ins_id)
            g_db.SqlParameters.Add(pro_id)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i).Item("name"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i).Item("value"))

            '执行插入
            g_db.ExecSQLPara(sql, True, "错误", CommandType.Text)
            pro_id = pro_id + 1
        Next

        If ds Is Nothing = False Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '判断名称是否已在公共构件库中存在，
    'pid为构件分类ID,不能和公共构件库中部分或全部构件相同。
    'descript为构件代号
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsRepeatItem(ByVal pid As Integer, ByVal name As String, ByVal descript As String) As Boolean

        Dim ds As DataSet = Nothing
        Dim sql As String
        ' A repeat means the same class, name and descript. Name and descript are trimmed before
        ' binding.
        sql = "select * from pub_cpt_item  where pid=? and name=? and descript=? "
        Dim pubname, desc As String
        pubname = Trim(name)
        desc = Trim(descript)

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pubname)
        g_db.SqlParameters.Add(desc)

        ' A failed query is reported as "not repeated", the same result as finding no rows.
        If g_db.QueryInterfacePara(sql, ds, "查询公共构件名称出错！") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False


        '释放资源
        If ds Is Nothing = False Then
            ds.Dispose()
            ds = Nothing
        End If

        Return True

    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '作用：已经判定名称和代号已存在时，判断其它项是否都一致
    'pid为构件分类ID
    'descript为代号
    'graphyid为几何体类型
    'values为实体中的数值
    '全部相等时，返回true和id（在pub_cpt_item中的id)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsCompletelySame(ByVal pid As Integer, ByVal name As String, ByVal descript As String, ByVal Graphyid As Integer, ByVal values() As Integer, ByRef id As Integer) As Boolean

        Dim ds As DataSet = Nothing
        Dim sql As String
        ' Name and descript are bound here as given, without trimming. The geometry type must also
        ' match.
        sql = "select id from pub_cpt_item where pid=? and name=? and descript=? and graphytype=? "


        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(descript)
        g_db.SqlParameters.Add(Graphyid)

        If g_db.QueryInterfacePara(sql, ds, "") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False
        '实参相等时，查出id
        id = CInt(ds.Tables(0).Rows(0).Item("id"))

        ' The parameters are ordered by id, which follows the insert order of AddPubCpt, so row i
        ' lines up with values(i).
        sql = "select value from pub_cpt_item_param where pid=? order by id"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.QueryInterfacePara(sql, ds, "")

        ' A missing or empty values array matches only an item with no stored parameters.
        If values Is Nothing OrElse values.Length = 0 Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                Return True
            Else
                Return False
            End If
            '多个属性时
        Else
            ' With values {30, 40}, stored rows "30","40" give True, while rows "40","30" or a
            ' single row give False.
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count <> values.Length Then
                Return False
            Else
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    ' Stored parameters are strings, so each one is converted with CInt before the
                    ' compare.
                    If CInt(ds.Tables(0).Rows(i).Item("value")) <> values(i) Then
                        Return False
                    End If
                Next
            End If
        End If

        Return True
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '判断录入库中是否已经包含了公共库中的那个构件。
    '根据录入ID，公共构件库表中构件的ID，判断录入构件库中是否包含了公共构件。
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Function IsInIns_cpt(ByVal pid As Integer, ByVal paperid As Integer, ByRef id As Integer) As Boolean

        Dim ds As DataSet
        Dim sql As String
        ' The pid column holds the paper id and pub_id holds the public item id.
        sql = "select id from ins_cpt_item where pid=? and pub_id =?"
        ds = Nothing

        g_db.SqlParameters.Clear()
        ' The paperid argument is bound to the pid column, and the pid argument to pub_id.
        g_db.SqlParameters.Add(paperid)
        g_db.SqlParameters.Add(pid)

        If g_db.QueryInterfacePara(sql, ds, "查询公共构件名称出错！") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 Then Return False

        ' The first column of the first match goes back to the caller through the ByRef id.
        id = CInt(ds.Tables(0).Rows(0).Item(0))


        '释放资源
        ds.Dispose()
        ds = Nothing

        Return True
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '作用：更新构件属性
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Shared Sub update_pub_cpt_item_property_wall(ByVal pub_id As Integer, ByVal name As String, ByVal value As String)
        Dim sql As String
        ' Every property row of this public item that has this name gets the new value. No row is
        ' added if none matches.
        sql = "update pub_cpt_item_property set value=? where pid=? and name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(value)
        g_db.SqlParameters.Add(pub_id)
        g_db.SqlParameters.Add(name)
        g_db.ExecSQLPara(sql, True, "更新出错", CommandType.Text)
    End Sub

End Class
