''' <summary>
''' Brings a project database into line with the master template database opened from the system
''' data folder. RePairProject opens the master and runs two repairs in turn. Each repair reads
''' reference rows from the master and rewrites rows in the project database passed in. The property
''' repair groups master properties by class and groups project properties by class and then by
''' instance, and it rebuilds an instance's property rows when their count differs from the class's.
''' The count repair replaces the project's rows with pid below 1000 when their total differs from
''' the master's. Every statement clears the connection's parameter list before adding positional
''' values for its ? placeholders.
''' </summary>
Public Class RePairClass
    Shared Sub RePairProject(ByVal db As SqlDB.DbClass)
        Dim MainDb As New SqlDB.DbClass
        ' Both repairs read their reference rows through MainDb, so it must be logged in before
        ' either of them runs.
        MainDb.DbLogin(PubModule.SysPath + "\data\default\\MainDB.sdf", "YOUR_DB_PASSWORD")
        RePairins_cpt_item_property(MainDb, db)
        RePairpub_cpt_count(MainDb, db)
    End Sub

    ' para coll 中的key=class id. 和 接口值的pid 是否一样，不一样 更新 接口参数
    Shared Sub RePairins_cpt_item_property(ByVal mainDb As SqlDB.DbClass, ByVal db As SqlDB.DbClass)
        Dim SrcDs As DataSet = Nothing
        Dim sql As String = "select a.id,b.name,b.value from pub_cpt_class a ,pub_cpt_property b where a.id=b.pid and b.ispublic='0' order by a.id"
        mainDb.SqlParameters.Clear()
        mainDb.QueryInterfacePara(sql, SrcDs, "")
        If SrcDs Is Nothing Then
            Return
        End If
        ' ParaColl maps a class id, used as the string key, to a Collection of that class's
        ' non-public properties. A group is created only when a row for it exists, so every group
        ' has at least one entry, which the later lookup through item (1) relies on.
        Dim ParaColl As New Collection
        Dim pid As String, proper As pubpropertyclass, col As Collection
        For i As Integer = 0 To SrcDs.Tables(0).Rows.Count - 1
            ' A fresh col is built on every row but is stored only when the id is new; otherwise
            ' it is replaced by the group that already exists.
            col = New Collection
            pid = SrcDs.Tables(0).Rows(i)("id")
            If Not ParaColl.Contains(pid) Then
                ParaColl.Add(col, pid)
            Else
                col = ParaColl(pid)
            End If
            proper = New pubpropertyclass
            proper.pid = SrcDs.Tables(0).Rows(i)("id")
            proper.name = SrcDs.Tables(0).Rows(i)("name")
            proper.value = SrcDs.Tables(0).Rows(i)("value")
            col.Add(proper)
        Next
        Dim DestDs As DataSet = Nothing
        ' Each row links a property of a project instance (c) to the public item that instance
        ' came from (a). Column 0 is that item's pid, which is matched against master class ids,
        ' and column 1 is the id of the instance that owns the property. Instances with no
        ' property rows are absent from this join.
        sql = "select a.pid, c.pid ,c.id,c.name ,c.value from pub_cpt_item a ,ins_cpt_item b ,ins_cpt_item_property c where a.id=b.pub_id and c.pid=b.id "
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, DestDs, "")
        If DestDs Is Nothing OrElse DestDs.Tables(0).Rows.Count = 0 Then
            Return
        End If
        ' ColItem is two levels deep: class id, then a Collection keyed by instance id, then that
        ' instance's ProperClass rows. For example, rows (5,12,…), (5,12,…) and (5,13,…) give
        ' ColItem("5") holding "12" with two properties and "13" with one.
        Dim ColItem As New Collection, cid As String
        For i As Integer = 0 To DestDs.Tables(0).Rows.Count - 1
            Dim ColClass As New Collection, classid As String
            cid = DestDs.Tables(0).Rows(i)(0)
            If Not ColItem.Contains(cid) Then
                ColItem.Add(ColClass, cid)
            Else
                ColClass = ColItem(cid)
            End If

            classid = DestDs.Tables(0).Rows(i)(1)
            Dim ColProper As New Collection
            If Not ColClass.Contains(classid) Then
                ColClass.Add(ColProper, classid)
            Else
                ColProper = ColClass(classid)
            End If
            Dim itemProper As New ProperClass
            itemProper.pid = DestDs.Tables(0).Rows(i)(1)
            itemProper.id = DestDs.Tables(0).Rows(i)(2)
            itemProper.name = DestDs.Tables(0).Rows(i)(3)
            itemProper.value = DestDs.Tables(0).Rows(i)(4)
            ColProper.Add(itemProper)
        Next

        ' Each master class group is looked up in ColItem by the pid of its first property, which
        ' is the class id of the whole group.
        Dim dstcol As Collection
        For i As Integer = 1 To ParaColl.Count
            cid = CType(CType(ParaColl(i), Collection)(1), pubpropertyclass).pid
            If ColItem.Contains(cid) Then
                dstcol = ColItem(cid)
                ' 更新
                If dstcol Is Nothing Or dstcol.Count = 0 Then
                    Continue For
                End If
                For j As Integer = 1 To dstcol.Count
                    Dim ColPro As Collection = dstcol(j)
                    ' Only counts are compared. An instance with 2 rows under a class that has 3
                    ' non-public properties is rebuilt, while equal counts leave the rows
                    ' untouched even if names or values differ. The instance id passed is the pid
                    ' of the instance's first ProperClass.
                    If ColPro.Count <> CType(ParaColl(i), Collection).Count Then
                        ' 更新
                        Updateins_cpt_item_property(db, CType(ColPro(1), ProperClass).pid, CType(ParaColl(i), Collection))
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Deletes every property row of instance pid, then inserts one row per pubpropertyclass in
    ''' col, in col's order. The delete runs before the empty check, so an empty col leaves the
    ''' instance with no property rows.
    ''' </summary>
    Shared Sub Updateins_cpt_item_property(ByVal db As SqlDB.DbClass, ByVal pid As Integer, ByVal col As Collection)
        Dim sql As String = "delete from ins_cpt_item_property where pid=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        db.ExecSQLPara(sql, True, "", CommandType.Text)
        If col Is Nothing Or col.Count = 0 Then
            Return
        End If
        ' Values are positional in table column order: owner pid, new id, name, value.
        sql = "insert into ins_cpt_item_property values(?,?,?,?)"
        For i As Integer = 1 To col.Count
            ' A new id is taken from DBOperationClass.GetTableNextID for every inserted row.
            Dim id As Integer = DBOperationClass.GetTableNextID("ins_cpt_item_property")
            db.SqlParameters.Clear()
            db.SqlParameters.Add(pid)
            db.SqlParameters.Add(id)
            db.SqlParameters.Add(CType(col(i), pubpropertyclass).name)
            db.SqlParameters.Add(CType(col(i), pubpropertyclass).value)
            db.ExecSQLPara(sql, True, "", CommandType.Text)
        Next
    End Sub


    Shared Sub RePairpub_cpt_item_param(ByVal mainDb As SqlDB.DbClass, ByVal db As SqlDB.DbClass)
    End Sub


    ''' <summary>
    ''' Follows the same delete-then-insert pattern for pub_cpt_item_param. The rows for pid are
    ''' removed, then each entry of col is written with its 1-based position as the second column
    ''' and the entry converted to Integer as the third.
    ''' </summary>
    Shared Sub Updatepub_cpt_item_param(ByVal db As SqlDB.DbClass, ByVal pid As Integer, ByVal col As Collection)
        Dim sql As String = "delete from pub_cpt_item_param where pid=?"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        db.ExecSQLPara(sql, True, "", CommandType.Text)
        If col Is Nothing Or col.Count = 0 Then
            Return
        End If
        sql = "insert into pub_cpt_item_param values(?,?,?)"
        For i As Integer = 1 To col.Count
            db.SqlParameters.Clear()
            db.SqlParameters.Add(pid)
            db.SqlParameters.Add(i)
            db.SqlParameters.Add(CType(col(i), Integer))
            db.ExecSQLPara(sql, True, "", CommandType.Text)
        Next
    End Sub

    ''' <summary>
    ''' Compares the number of project rows with pid below 1000 against the number of master rows,
    ''' and rewrites only on a mismatch; equal counts skip the rewrite even if contents differ. For
    ''' example, 40 master rows against 38 project rows causes the 38 to be deleted and all 40 to be
    ''' inserted with their own pid and id.
    ''' </summary>
    Shared Sub RePairpub_cpt_count(ByVal mainDb As SqlDB.DbClass, ByVal db As SqlDB.DbClass)
        Dim SrcDs As DataSet = Nothing
        Dim sql As String = "select pid,id,name,condition from pub_cpt_count order by pid ,id"
        mainDb.SqlParameters.Clear()
        mainDb.QueryInterfacePara(sql, SrcDs, "")
        If SrcDs Is Nothing Then
            Return
        End If

        Dim DestDs As DataSet = Nothing
        ' count(*) without grouping yields exactly one row, so the Rows.Count test below only
        ' guards against a missing result.
        sql = "select count(*)  from pub_cpt_count where pid<1000"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, DestDs, "")
        If DestDs Is Nothing OrElse DestDs.Tables(0).Rows.Count = 0 Then
            Return
        End If
        If CInt(DestDs.Tables(0).Rows(0)(0)) <> SrcDs.Tables(0).Rows.Count Then
            ' This delete removes only rows with pid below 1000 before the master rows are
            ' copied in.
            sql = "delete from pub_cpt_count where pid<1000"
            db.SqlParameters.Clear()
            db.ExecSQLPara(sql, True, "", CommandType.Text)
            ' Columns are copied positionally as pid, id, name, condition, matching the order of
            ' the master select.
            sql = "insert into pub_cpt_count values(?,?,?,?)"
            For i As Integer = 0 To SrcDs.Tables(0).Rows.Count - 1
                db.SqlParameters.Clear()
                db.SqlParameters.Add(SrcDs.Tables(0).Rows(i)("pid"))
                db.SqlParameters.Add(SrcDs.Tables(0).Rows(i)("id"))
                db.SqlParameters.Add(SrcDs.Tables(0).Rows(i)("name"))
                db.SqlParameters.Add(SrcDs.Tables(0).Rows(i)("condition"))
                db.ExecSQLPara(sql, True, "", CommandType.Text)
            Next

        End If
    End Sub

End Class
