''' <summary>
''' Upgrades an open project database, one numbered step at a time, until it matches the schema and
''' reference data of the default database under SysPath. SJProject compares the number stored in
''' the default database's prj_project (GetLastNo) with the project's own number (GetCurNo, through
''' the shared g_Projectdb connection). It then loops: it re-reads the project number, runs the step
''' method for that number and records the next number with UpdateNo, until the two numbers match or
''' a number has no step. Step methods change the project through their db argument, which SJProject
''' always passes as g_Projectdb. Several steps also read reference rows from the default database,
''' either over their own connection or through LoadData and InsertData. Steps must run in number
''' order because later ones rebuild tables or replace rows that earlier ones wrote.
''' </summary>
Public  Class ProjectSJClass
    ''' <summary>
    ''' Gives every project instance item whose template item has pid 55 a property row with a fixed
    ''' name and default text. The item ids come from a single join of pub_cpt_item and ins_cpt_item
    ''' on pub_id. Property ids start from Func.DBOperationClass.GetTableNextID and are then counted
    ''' up locally, one per row. proid is incremented before it is used, so the first inserted id is
    ''' one above the returned value. For example, if GetTableNextID gives 120, the rows get 121,
    ''' 122 and so on.
    ''' </summary>
    Private Sub sj(ByVal db As SqlDB.DbClass)
        Dim sql As String = ""
        sql = "select c.id from pub_cpt_item a,ins_cpt_item c where a.pid=55 and c.pub_id=a.id "
        db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        db.QueryInterfacePara(sql, ds)

        Dim proid As Integer = Func.DBOperationClass.GetTableNextID("ins_cpt_item_property")

        ' ds.Tables(0) is used without a check, so the query must have produced a DataSet. With
        ' zero rows the loop body never runs and nothing is inserted.
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            proid = proid + 1
            sql = "insert into ins_cpt_item_property values(?,?,?,?)"
            db.SqlParameters.Clear()
            ' CInt throws if a row's id is DBNull, which ends the loop with the earlier rows
            ' already inserted.
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("id")))
            db.SqlParameters.Add(proid)
            db.SqlParameters.Add("砼强度")
            db.SqlParameters.Add("随工程设置")
            db.ExecSQLPara(sql)
        Next
    End Sub
    ''' <summary>
    ''' Returns True when the project finishes at the default database's number. Returns False when
    ''' either number is unavailable or not numeric, or when the project's number is the higher one.
    ''' The Case labels and UpdateNo arguments are zero-padded four-character strings, and for such
    ''' strings the plain string comparisons order them like numbers. For example, "0243" sorts
    ''' after "0237" because the first differing character is 4 against 3. The Boolean results of
    ''' the step methods are not examined; only the number that UpdateNo writes decides what runs
    ''' next.
    ''' </summary>
    Public Function SJProject() As Boolean
        ' GetLastNo returns "0" when its query on the default database fails, and that ends the
        ' upgrade before anything in the project is touched.
        Dim curVer As String = GetLastNo()
        If curVer = "0" Then
            Return False
        End If
        ' GetCurNo reads through g_Projectdb, so the project connection must already be logged in
        ' when SJProject is called; it also returns "0" on a failed query.
        Dim dbver As String = GetCurNo()
        If Not IsNumeric(curVer) Then
            Return False
        End If
        If Not IsNumeric(dbver) Then
            Return False
        End If
        ' A project number that sorts after the default database's number means the project is
        ' newer than this program's data; the message is shown and the project is left unchanged.
        If dbver > curVer Then
            MsgBox("旧版本不能打开新版本工程")
            Return False
        End If
        ' The marquee indicator is ended in the Finally block, so it closes on every Return inside
        ' the loop and also when a step throws an exception.
        Dim mp As New Func.MarqueeProgressClass
        mp.StartProgress("正在升级工程...")
        Try
            ' Each pass re-reads the number from the database instead of trusting a local
            ' variable, so a step counts as done only once UpdateNo has written its new number.
            ' Trace with project "0264" and default "0267": the first pass runs SJ0264to0265 and
            ' writes "0265", the second writes "0266", the third writes "0267". The fourth pass
            ' finds the two numbers equal and returns True.
            Do While True
                ' On the first pass this catches a failed GetCurNo before the loop, since "0"
                ' passes both IsNumeric and the newer-version test. On later passes dbver holds a
                ' number that matched a Case, so this test does not fire there.
                If dbver = "0" Then
                    Return False
                End If
                dbver = GetCurNo()
                ' Equality with the default database's number is tested before the Select, so a
                ' project that is already current runs no step at all.
                If dbver = curVer Then
                    Return True
                End If
                ' Each Case runs the step that turns the matched number into the next one, then
                ' records that next number. The numbers "0231" and "0258" only advance the number
                ' and change no data. The "0230" case runs SJ0220to0231.
                Select Case dbver
                    Case "0220"
                        ' Every step receives g_Projectdb, the same connection that GetCurNo and
                        ' UpdateNo use, so the number written afterwards lands in the database the
                        ' step has just changed.
                        SJ0220to0230(g_Projectdb)
                        UpdateNo("0230")
                    Case "0230"
                        SJ0220to0231(g_Projectdb)
                        UpdateNo("0231")
                    Case "0231"
                        UpdateNo("0232")
                    Case "0232"
                        SJ0232to0233(g_Projectdb)
                        UpdateNo("0233")
                    Case "0233"
                        SJ0233to0234(g_Projectdb)
                        UpdateNo("0234")
                    Case "0234"
                        SJ0234to0235(g_Projectdb)
                        UpdateNo("0235")
                    Case "0235"
                        SJ0235to0236(g_Projectdb)
                        UpdateNo("0236")
                    Case "0236"
                        SJ0236to0237(g_Projectdb)
                        UpdateNo("0237")
                    Case "0237"
                        SJ0237to0238(g_Projectdb)
                        UpdateNo("0238")
                    Case "0238"
                        SJ0238to0239(g_Projectdb)
                        UpdateNo("0239")
                    Case "0239"
                        SJ0239to0240(g_Projectdb)
                        UpdateNo("0240")
                    Case "0240"
                        SJ0240to0241(g_Projectdb)
                        UpdateNo("0241")
                    Case "0241"
                        SJ0241to0242(g_Projectdb)
                        UpdateNo("0242")
                    Case "0242"
                        SJ0242to0243(g_Projectdb)
                        UpdateNo("0243")
                    Case "0243"
                        SJ0243to0244(g_Projectdb)
                        UpdateNo("0244")
                    Case "0244"
                        SJ0244to0245(g_Projectdb)
                        UpdateNo("0245")
                    Case "0245"
                        SJ0245to0246(g_Projectdb)
                        UpdateNo("0246")
                    Case "0246"
                        SJ0246to0247(g_Projectdb)
                        UpdateNo("0247")
                    Case "0247"
                        SJ0247to0248(g_Projectdb)
                        UpdateNo("0248")
                    Case "0248"
                        SJ0248to0249(g_Projectdb)
                        UpdateNo("0249")
                    Case "0249"
                        SJ0249to0250(g_Projectdb)
                        UpdateNo("0250")
                    Case "0250"
                        SJ0250to0251(g_Projectdb)
                        UpdateNo("0251")
                    Case "0251"
                        SJ0251to0252(g_Projectdb)
                        UpdateNo("0252")
                    Case "0252"
                        SJ0252to0253(g_Projectdb)
                        UpdateNo("0253")
                    Case "0253"
                        SJ0253to0254(g_Projectdb)
                        UpdateNo("0254")
                    Case "0254"
                        SJ0254to0255(g_Projectdb)
                        UpdateNo("0255")
                    Case "0255"
                        SJ0255to0256(g_Projectdb)
                        UpdateNo("0256")
                    Case "0256"
                        SJ0256to0257(g_Projectdb)
                        UpdateNo("0257")
                    Case "0257"
                        SJ0257to0258(g_Projectdb)
                        UpdateNo("0258")
                    Case "0258"
                        UpdateNo("0259")
                    Case "0259"
                        SJ0259to0260(g_Projectdb)
                        UpdateNo("0260")
                    Case "0260"
                        SJ0260to0261(g_Projectdb)
                        UpdateNo("0261")
                    Case "0261"
                        SJ0261to0262(g_Projectdb)
                        UpdateNo("0262")
                    Case "0262"
                        SJ0262to0263(g_Projectdb)
                        UpdateNo("0263")
                    Case "0263"
                        SJ0263to0264(g_Projectdb)
                        UpdateNo("0264")
                    Case "0264"
                        SJ0264to0265(g_Projectdb)
                        UpdateNo("0265")
                    Case "0265"
                        SJ0265to0266(g_Projectdb)
                        UpdateNo("0266")
                    Case "0266"
                        SJ0266to0267(g_Projectdb)
                        UpdateNo("0267")
                    ' A number with no Case ends the loop with True, even though it differs from
                    ' the default database's number.
                    Case Else
                        Return True
                End Select
            Loop
        Finally
            mp.EndProgress()
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Writes the new number with no WHERE clause, so every row of prj_project receives it, while
    ''' GetCurNo and GetLastNo read only the first row. It uses g_Projectdb directly rather than a
    ''' db argument. SJProject relies on this write to move past the step it has just run.
    ''' </summary>
    Private Sub UpdateNo(ByVal curNo As String)
        Dim sql As String = "update prj_project set no=? "
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(curNo)
        g_Projectdb.ExecSQLPara(sql)
    End Sub
    ''' <summary>
    ''' Reads a whole table from the default database over a connection that it opens and disposes
    ''' itself, so the caller's project connection plays no part. The table name is concatenated
    ''' into the SQL; both callers here pass literal names. ds is set to Nothing first so the caller
    ''' never keeps a DataSet from before the call. What ds holds afterwards is whatever
    ''' QueryInterfacePara returned.
    ''' </summary>
    Private Sub LoadData(ByVal tablename As String, ByRef ds As DataSet)
        ds = Nothing
        Dim db As New SqlDB.DbClass
        db.DbLogin(SysPath & "\data\default\\MainDB.sdf", "DB_PASSWORD")
        Dim str As String = ""
        str = "select * from " & tablename
        db.SqlParameters.Clear()
        db.QueryInterfacePara(str, ds)
        db.Dispose()
    End Sub
    ''' <summary>
    ''' Replaces the contents of a table in db with the rows of ds. It deletes all existing rows,
    ''' then runs one positional insert per DataRow. The marker list is built from the column count,
    ''' so the target table must have the same number and order of columns as the source. The first
    ''' failed insert ends the copy, and the rows already inserted stay in place.
    ''' </summary>
    Private Sub InsertData(ByVal db As SqlDB.DbClass, ByVal ds As DataSet, ByVal tablename As String)
        Dim str As String = ""
        ' Deleting first makes the copy a full replacement; on a freshly created table, as in
        ' SJ0220to0230, the delete removes nothing.
        str = "delete from " & tablename
        db.SqlParameters.Clear()
        db.ExecSQLPara(str, True, "删除出错")
        Dim colCount As Integer = ds.Tables(0).Columns.Count
        Dim parastr As String = ""
        For i As Integer = 0 To colCount - 1
            parastr = parastr & "?,"
        Next
        ' For three columns the loop builds "?,?,?," and Substring drops the trailing comma to
        ' give "?,?,?". With zero columns the string would be empty and Substring would get a
        ' negative length, so ds needs at least one column.
        parastr = parastr.Substring(0, parastr.Length - 1)
        str = "insert into " & tablename & " values(" & parastr & ")"
        db.SqlParameters.Clear()

        For Each dr As DataRow In ds.Tables(0).Rows
            For i As Integer = 0 To colCount - 1
                ' Values are added by column position to match the positional VALUES list; column
                ' names play no part.
                db.SqlParameters.Add(dr.Item(i))
            Next
            If db.ExecSQLPara(str) = False Then
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds four pub_cpt_count rows with ids 885 to 888: two under pid 24 and two under pid 27.
    ''' Each pid gets one row of each of the two labels, with 0 in the last column. This step always
    ''' returns True.
    ''' </summary>
    Private Function SJ0266to0267(ByVal db As SqlDB.DbClass) As Boolean
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        sql = "insert into pub_cpt_count values(24,885,'拱形面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql, True, Nothing)
        sql = "insert into pub_cpt_count values(27,886,'拱形面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql, True, Nothing)
        sql = "insert into pub_cpt_count values(24,887,'矩形面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql, True, Nothing)
        sql = "insert into pub_cpt_count values(27,888,'矩形面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql, True, Nothing)
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds prj_layerCAD_set with an orderid column and writes the existing rows back sorted by
    ''' fileName, the rows of one file sharing one orderid.
    ''' </summary>
    Private Function SJ0265to0266(ByVal db As SqlDB.DbClass) As Boolean
        Dim ds As DataSet = Nothing
        Dim sql As String = ""
        '删除prj_layerCAD_set
        sql = "select * from prj_layerCAD_set order by fileName"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds, Nothing)
        ' From here on the layer settings exist only in ds; the create and the insert loop that
        ' follow are what put them back into the database.
        sql = "drop table prj_layerCAD_set"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table prj_layerCAD_set " & _
            "(  fileName             nvarchar(250)        not null," & _
            "layername            nvarchar(50)         null," & _
            "layershow            int                  null," & _
            "orderid              int                  null)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If
        ' An empty old table needs only the new schema, so the numbering and inserts are skipped.
        If ds.Tables(0).Rows.Count = 0 Then
            Return True
        End If
        ' The Collection acts as a set of file names already seen: the file name is the key and
        ' the stored value is just an empty string. VB Collection keys compare without regard to
        ' case, so names that differ only in case share one orderid.
        Dim col As New Collection
        Dim orderid As Integer = 0
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' The counter rises only when a name is met for the first time. Rows sorted as file A,
            ' file A, file B get orderid 1, 1, 2.
            If col.Contains(CStr(ds.Tables(0).Rows(i).Item(0))) = False Then
                orderid = orderid + 1
                col.Add("", CStr(ds.Tables(0).Rows(i).Item(0)))
            End If
            sql = "insert into prj_layerCAD_set values(?,?,?,?)"
            db.SqlParameters.Clear()
            ' CStr and CInt throw on DBNull, so every old row needs fileName, layername and
            ' layershow filled in. Such an exception passes out through SJProject, leaving the
            ' table partly refilled.
            db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item(0)))
            db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item(1)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(2)))
            db.SqlParameters.Add(orderid)
            ' A failed insert returns False at once, but SJProject still records the next number
            ' after this step.
            If db.ExecSQLPara(sql) = False Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Adds three pub_class_DeFinedCount rows under class 10, ids 1076 to 1078, each with 0 in the
    ''' last column. These ids follow 1073 to 1075, which SJ0252to0253 inserts under class 65.
    ''' </summary>
    Private Function SJ0264to0265(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = "INSERT INTO pub_class_DeFinedCount VALUES(10, 1076, '栏板模板',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "INSERT INTO pub_class_DeFinedCount VALUES(10, 1077, '栏板体积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "INSERT INTO pub_class_DeFinedCount VALUES(10, 1078, '扶手(栏杆)长度',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Creates sys_tipmsg in the project and fills it with a copy of the default database's
    ''' sys_tipmsg. The create must succeed first; if it fails, the step returns False and nothing
    ''' is copied. LoadData reads the rows over its own connection and InsertData writes them
    ''' through db, so the three columns must line up with the source table's column order.
    ''' </summary>
    Private Function SJ0220to0230(ByVal db As SqlDB.DbClass) As Boolean
        'sys_tipmsg
        Dim sql As String = ""
        sql = "create table sys_tipmsg " & _
            "(name                 nvarchar(50)         null," & _
            "step                 int                  null," & _
            "tipMsg               nvarchar(100)         null)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If
        Dim tablename As String = "sys_tipmsg"
        Dim ds As DataSet = Nothing
        ' ds is passed ByRef, so LoadData fills the local variable before InsertData uses it.
        LoadData(tablename, ds)
        InsertData(db, ds, tablename)
    End Function
    ''' <summary>
    ''' Replaces pub_cpt_property row 42 by deleting it and inserting new values, then adds
    ''' prj_type_dict entry 114 under type 20. The delete runs first so the insert does not add a
    ''' second row with id 42. If no row 42 exists, the delete changes nothing and the insert still
    ''' runs. The number 20 appears both as the property's fifth value and as the dictionary entry's
    ''' type.
    ''' </summary>
    Private Function SJ0220to0231(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""

        sql = "delete from pub_cpt_property  where id=42"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_property values(24,42,'楼层 底标高(mm)','0',20,1,0)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If

        sql = "insert into prj_type_dict values(114,20,'取墙底')"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If
    End Function
    ''' <summary>
    ''' Rebuilds prj_project with three extra text columns at the end (rulename, qdkname, dekname).
    ''' It reads the old table, drops and recreates it, then inserts one row back. Only the first
    ''' old row is carried over, so prj_project must hold at least one row. Column no, at index 16,
    ''' is copied as it was; UpdateNo then overwrites it after this step.
    ''' </summary>
    Private Function SJ0232to0233(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "select * from prj_project "
        db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        db.QueryInterfacePara(sql, ds)

        sql = "drop table prj_project"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table prj_project " & _
            "(name                 nvarchar(100)        null," & _
            "path                 nvarchar(200)        null," & _
            "createunit           nvarchar(100)        null," & _
            "buildunit            nvarchar(100)        null," & _
            "designunit           nvarchar(100)        null," & _
            "projecttype          nvarchar(20)         null," & _
            "area                 nvarchar(20)         null," & _
            "writer               nvarchar(40)         null," & _
            "code                 nvarchar(50)         null," & _
            "writeunit            nvarchar(100)        null," & _
            "writerdata           nvarchar(20)         null," & _
            "swsj_height          nvarchar(10)         null," & _
            "zrsj_height          nvarchar(10)         null," & _
            "dxsw_height          nvarchar(10)         null," & _
            "curpaper             int                  null," & _
            "cpt_fid              int                  null," & _
            "no                   nvarchar(20)         null," & _
            "mode                 int                  null," & _
            "rulename             nvarchar(20)         null," & _
            "qdkname              nvarchar(20)         null," & _
            "dekname              nvarchar(20)         null)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If

        ' The Add calls must follow the new column order: indexes 0 to 6 are copied, writer and
        ' code are written as empty strings, and 9 and 10 are copied. Then 11 and 12 are checked,
        ' 13 to 17 are copied, and empty strings fill the three new columns, 21 values in all.
        sql = "insert into prj_project values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(0))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(1))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(2))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(3))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(4))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(5))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(6))
        db.SqlParameters.Add("")
        db.SqlParameters.Add("")
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(9))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(10))
        ' A swsj_height or zrsj_height value that IsNumeric rejects is written as "0". For
        ' example, "abc" or an empty string becomes "0", while "3.5" is kept. CStr throws if the
        ' old value is DBNull.
        Dim str As String = CStr(ds.Tables(0).Rows(0).Item(11))
        If IsNumeric(str) = False Then
            str = "0"
        End If
        db.SqlParameters.Add(str)

        str = CStr(ds.Tables(0).Rows(0).Item(12))
        If IsNumeric(str) = False Then
            str = "0"
        End If
        db.SqlParameters.Add(str)
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(13))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(14))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(15))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(16))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(17))
        db.SqlParameters.Add("")
        db.SqlParameters.Add("")
        db.SqlParameters.Add("")
        ' A failed insert only shows a message box, and the step runs to its end either way; by
        ' this point the table has already been recreated.
        If db.ExecSQLPara(sql) = False Then
            MsgBox("")
        End If
    End Function
    ''' <summary>
    ''' Adds pub_cpt_count rows 661 to 666: one under each of pids 7 and 8, and two under each of
    ''' pids 9 and 10. The second row of each pair has 1 in the last column instead of 0. No insert
    ''' result is examined, so a failing row does not stop the ones after it.
    ''' </summary>
    Private Function SJ0233to0234(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into pub_cpt_count values(7,661,'砌体体积(弧形)',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(8,662,'砌体体积(弧形)',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(9,663,'砼墙体积(弧形)',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(9,664,'砼墙模板(弧形)',1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(10,665,'砼墙体积(弧形)',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(10,666,'砼墙模板(弧形)',1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Adds Prj_TQD_CPTType rows 22 and 23. The two rows share their second and fourth values and
    ''' differ only in the third. SJ0257to0258 later adds row 24, that time naming the columns
    ''' explicitly.
    ''' </summary>
    Private Function SJ0234to0235(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into Prj_TQD_CPTType values(22,'砼墙','砼外墙','砼墙体积(弧形)')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into Prj_TQD_CPTType values(23,'砼墙','砼内墙','砼墙体积(弧形)')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Adds pub_cpt_count row 667 under pid 34, and a pub_cpt_addparam row whose first value
    ''' repeats 667, with parameter id 43 and the default text '2800'.
    ''' </summary>
    Private Function SJ0235to0236(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into pub_cpt_count values(34,667,'有吊顶柱面面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_addparam values(667,43,'吊顶高度','2800',0,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Creates the empty tables CAD_Save_fno and CAD_Save_fno_wall. Each create is checked and a
    ''' failure returns False at once. If the first create fails, the second is never attempted; if
    ''' the second fails, the first table stays in place.
    ''' </summary>
    Private Function SJ0236to0237(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""

        sql = "create table CAD_Save_fno (" & _
            "id                   int                  null," & _
            "gj_name              nvarchar(20)         null," & _
            "fno                  int                  null," & _
            "name                 nvarchar(50)         null," & _
            "isBz                 int                  null," & _
            "isLine               int                  null)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If
        sql = "create table CAD_Save_fno_wall " & _
            "(id                   int                  null," & _
            "type                 nvarchar(10)         null," & _
            "wfno                 nvarchar(50)         null," & _
            "mfno                 nvarchar(50)         null," & _
            "size                 nvarchar(100)        null)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If
    End Function
    ''' <summary>
    ''' Adds prj_layer_pen rows with id 1000, pen width 1 and colour 192, 192, 192 for a fixed list
    ''' of fno values: 101, 102, 301 to 304, 805, 806 and 809 to 812. SJ0238to0239 deletes the id
    ''' 1000 rows for these same fnos and writes pens with other ids, so the two steps must run in
    ''' this order.
    ''' </summary>
    Private Function SJ0237to0238(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(101, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(102, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(102, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(301, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(302, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(303, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(304, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(809, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(810, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(811, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(812, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(805, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(806, 1000, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

    End Function
    ''' <summary>
    ''' Replaces the id 1000 pens from SJ0237to0238 with pens that have other ids, and adds three
    ''' brush rows. Each delete matches both fno and id 1000. It therefore removes every row that
    ''' step wrote for that fno, repeats included, while the fno's other pens stay.
    ''' </summary>
    Private Function SJ0238to0239(ByVal db As SqlDB.DbClass) As Boolean
        '删除prj_layer_pen，
        Dim sql As String = ""
        sql = "delete from prj_layer_pen where fno=101 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=102 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=301 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=302 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=303 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=304 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=805 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=806 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=809 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=810 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=811 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer_pen where fno=812 and id=1000"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)


        ' The new pens keep width 1 and colour 192, 192, 192. They take id 7 for fnos 101 and 102,
        ' id 5 for fnos 809 to 812, and id 3 for fnos 805 and 806. The fnos 301 to 304 get no new
        ' pen here.
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(101, 7, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(102, 7, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(809, 5, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(810, 5, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(811, 5, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(812, 5, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(805, 3, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(806, 3, 1, 192, 192, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' The brush rows for fno 810, ids 3 to 5, all use pattern 2 and a zero background colour;
        ' only the foreground colour differs between them.
        sql = "insert into prj_layer_brush(fno, id,brushPattern, brushforecolorr, brushforecolorg, brushforecolorb " & _
            ",brushbackcolorr,brushbackcolorg,brushbackcolorb)" & _
            "values(810, 3, 2, 0, 128, 128,0,0,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_brush(fno, id,brushPattern, brushforecolorr, brushforecolorg, brushforecolorb " & _
            ",brushbackcolorr,brushbackcolorg,brushbackcolorb)" & _
            "values(810, 4, 2, 0, 0, 255,0,0,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_brush(fno, id,brushPattern, brushforecolorr, brushforecolorg, brushforecolorb " & _
            ",brushbackcolorr,brushbackcolorg,brushbackcolorb)" & _
            "values(810, 5, 2, 192, 192,192,0,0,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Drops ins_compute_result and creates it again with fifteen columns. The old rows are not
    ''' read first, so any stored results are gone after this step.
    ''' </summary>
    Private Function SJ0239to0240(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String
        sql = "drop table ins_compute_result"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table ins_compute_result " & _
            "(id                   int                  null," & _
            "pid                  int                  null," & _
            "floorfrom            int                  null," & _
            "floorto              int                  null," & _
            "papername            nvarchar(20)         null," & _
            "cptclass             nvarchar(30)         null," & _
            "fno                  int                  null," & _
            "fid                  int                  null," & _
            "name                 nvarchar(50)         null, " & _
            "position             nvarchar(20)         null," & _
            "formula              nvarchar(500)        null," & _
            "result               nvarchar(20)         null," & _
            "pfid                 int                  null," & _
            "orderid              int                  null," & _
            "remark               nvarchar(50)         null )"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Adds graphy 100 under pid 36 with one parameter (index 1, last value 150). It also adds
    ''' three pub_cpt_count rows, 668 to 670, whose first value is that same 100.
    ''' </summary>
    Private Function SJ0240to0241(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into pub_cpt_graphy values(36,100,'随墙厚','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(100,1,0,0,150)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(100,668,'砼体积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(100,669,'模板面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(100,670,'粉刷面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Replaces the project's sys_qdk and sys_dek with fresh copies of the default database's
    ''' tables, recreating each one with an index before refilling it. The source rows come through
    ''' dbsys, a second connection to the default database, and the project is written through db.
    ''' dbsys is disposed on the early return, and also after the second read once both sets of rows
    ''' have been fetched.
    ''' </summary>
    Private Function SJ0241to0242(ByVal db As SqlDB.DbClass) As Boolean
        Dim ds As DataSet = Nothing
        Dim dbsys As New SqlDB.DbClass
        dbsys.DbLogin(SysPath & "\data\default\\MainDB.sdf", "DB_PASSWORD")
        Dim sql As String = "select * from sys_qdk"
        dbsys.SqlParameters.Clear()
        ' Each table is rebuilt in a fixed order: read from the default database, drop in the
        ' project, create, index, insert. Reading comes first so that the drop cannot remove the
        ' source of the copy.
        dbsys.QueryInterfacePara(sql, ds)
        sql = "drop table sys_qdk"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "  create table sys_qdk " & _
            "(qd_id                int                  null," & _
            "zy_no                nvarchar(10)         null," & _
            "zy_na                nvarchar(50)         null," & _
            "fb_no                nvarchar(10)         null," & _
            "fb_na                nvarchar(50)         null," & _
            "qd_no                nvarchar(10)         null," & _
            "qd_na                nvarchar(50)         null," & _
            "dw                   nvarchar(10)         null," & _
            "qd_sx                nvarchar(50)         null," & _
            "IsLock               int                  null)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create   index idx_sys_qdk on sys_qdk (qd_no)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' Ten parameter markers match the ten created columns. Values are copied by position, so
        ' the source table must list its columns in the same order.
        sql = "insert into sys_qdk values(?,?,?,?,?,?,?,?,?,?)"
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            db.SqlParameters.Clear()
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(0))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(1))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(2))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(3))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(4))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(5))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(6))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(7))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(8))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(9))

            ' A failed sys_qdk insert stops the step and returns False; the sys_dek inserts
            ' further down do not check their results.
            If db.ExecSQLPara(sql) = False Then
                dbsys.Dispose()
                Return False
            End If
        Next
        ' ds is passed again to receive the sys_dek rows; the sys_qdk rows it held are no longer
        ' needed at this point.
        sql = "select * from sys_dek"
        dbsys.SqlParameters.Clear()
        dbsys.QueryInterfacePara(sql, ds)
        dbsys.Dispose()
        sql = "drop table sys_dek"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table sys_dek " & _
            "(chapter_no           int                  null," & _
            "chapter              nvarchar(50)         null," & _
            "sector_no            int                  null," & _
            "sector               nvarchar(50)         null," & _
            "item_no              int                  null," & _
            "item                 nvarchar(50)         null," & _
            "item_id              int                  null," & _
            "de_id                nvarchar(20)         null," & _
            "de_no                nvarchar(20)         null," & _
            "de_na                nvarchar(100)        null," & _
            "de_dw                nvarchar(10)         null," & _
            "de_sx                nvarchar(100)        null," & _
            "isLock               int                  null)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create   index idx_sys_dek on sys_dek (item_id)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' Thirteen markers match the thirteen columns of the new sys_dek, and each value is again
        ' copied by position.
        sql = "insert into sys_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?)"
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            db.SqlParameters.Clear()
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(0))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(1))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(2))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(3))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(4))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(5))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(6))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(7))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(8))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(9))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(10))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(11))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(12))
            db.ExecSQLPara(sql)
        Next
    End Function
    ''' <summary>
    ''' Repeats the sys_qdk and sys_dek copy of SJ0241to0242 with wider columns: qd_no and dw become
    ''' 50 characters in sys_qdk, and de_no and de_dw become 50 in sys_dek. It then rebuilds
    ''' prj_project with a new IsStudy column. Both lookup tables are dropped and refilled from the
    ''' default database again, so their project contents are replaced once more.
    ''' </summary>
    Private Function SJ0242to0243(ByVal db As SqlDB.DbClass) As Boolean
        Dim ds As DataSet = Nothing
        Dim dbsys As New SqlDB.DbClass
        dbsys.DbLogin(SysPath & "\data\default\\MainDB.sdf", "DB_PASSWORD")
        Dim sql As String = "select * from sys_qdk"
        dbsys.SqlParameters.Clear()
        dbsys.QueryInterfacePara(sql, ds)
        sql = "drop table sys_qdk"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "  create table sys_qdk " & _
            "(qd_id                int                  null," & _
            "zy_no                nvarchar(10)         null," & _
            "zy_na                nvarchar(50)         null," & _
            "fb_no                nvarchar(10)         null," & _
            "fb_na                nvarchar(50)         null," & _
            "qd_no                nvarchar(50)         null," & _
            "qd_na                nvarchar(50)         null," & _
            "dw                   nvarchar(50)         null," & _
            "qd_sx                nvarchar(50)         null," & _
            "IsLock               int                  null)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create   index idx_sys_qdk on sys_qdk (qd_no)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into sys_qdk values(?,?,?,?,?,?,?,?,?,?)"
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            db.SqlParameters.Clear()
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(0))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(1))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(2))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(3))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(4))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(5))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(6))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(7))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(8))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(9))

            If db.ExecSQLPara(sql) = False Then
                dbsys.Dispose()
                Return False
            End If
        Next
        sql = "select * from sys_dek"
        dbsys.SqlParameters.Clear()
        dbsys.QueryInterfacePara(sql, ds)
        dbsys.Dispose()
        sql = "drop table sys_dek"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table sys_dek " & _
            "(chapter_no           int                  null," & _
            "chapter              nvarchar(50)         null," & _
            "sector_no            int                  null," & _
            "sector               nvarchar(50)         null," & _
            "item_no              int                  null," & _
            "item                 nvarchar(50)         null," & _
            "item_id              int                  null," & _
            "de_id                nvarchar(20)         null," & _
            "de_no                nvarchar(50)         null," & _
            "de_na                nvarchar(100)        null," & _
            "de_dw                nvarchar(50)         null," & _
            "de_sx                nvarchar(100)        null," & _
            "isLock               int                  null)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create   index idx_sys_dek on sys_dek (item_id)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into sys_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?)"
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            db.SqlParameters.Clear()
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(0))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(1))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(2))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(3))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(4))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(5))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(6))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(7))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(8))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(9))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(10))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(11))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(12))
            db.ExecSQLPara(sql)
        Next

        ' The prj_project rebuild uses the same read, drop, create and single-row insert as
        ' SJ0232to0233. ds is reset first so that the query fills a fresh variable.
        sql = "select * from prj_project "
        db.SqlParameters.Clear()
        ds = Nothing
        db.QueryInterfacePara(sql, ds)

        sql = "drop table prj_project"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table prj_project " & _
            "(name                 nvarchar(100)        null," & _
            "path                 nvarchar(200)        null," & _
            "createunit           nvarchar(100)        null," & _
            "buildunit            nvarchar(100)        null," & _
            "designunit           nvarchar(100)        null," & _
            "projecttype          nvarchar(20)         null," & _
            "area                 nvarchar(20)         null," & _
            "writer               nvarchar(40)         null," & _
            "code                 nvarchar(50)         null," & _
            "writeunit            nvarchar(100)        null," & _
            "writerdata           nvarchar(20)         null," & _
            "swsj_height          nvarchar(10)         null," & _
            "zrsj_height          nvarchar(10)         null," & _
            "dxsw_height          nvarchar(10)         null," & _
            "curpaper             int                  null," & _
            "cpt_fid              int                  null," & _
            "no                   nvarchar(20)         null," & _
            "mode                 int                  null," & _
            "rulename             nvarchar(20)         null," & _
            "qdkname              nvarchar(20)         null," & _
            "dekname              nvarchar(20)         null," & _
            "IsStudy              int                  null)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If

        ' Twenty-two positional values are passed. The first eighteen follow SJ0232to0233: writer
        ' and code are blanked and the two height columns are forced to be numeric. Then come
        ' empty strings for rulename, qdkname and dekname, and "0" for IsStudy. Source columns 18
        ' to 20 are not read.
        sql = "insert into prj_project values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(0))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(1))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(2))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(3))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(4))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(5))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(6))
        db.SqlParameters.Add("")
        db.SqlParameters.Add("")
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(9))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(10))

        ' The same numeric guard applies here: a non-numeric swsj_height or zrsj_height, such as
        ' an empty string, is stored as "0".
        Dim str As String = CStr(ds.Tables(0).Rows(0).Item(11))
        If IsNumeric(str) = False Then
            str = "0"
        End If
        db.SqlParameters.Add(str)

        str = CStr(ds.Tables(0).Rows(0).Item(12))
        If IsNumeric(str) = False Then
            str = "0"
        End If
        db.SqlParameters.Add(str)
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(13))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(14))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(15))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(16))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(17))

        db.SqlParameters.Add("")
        db.SqlParameters.Add("")
        db.SqlParameters.Add("")
        db.SqlParameters.Add("0")
        If db.ExecSQLPara(sql) = False Then
            MsgBox("")
        End If
    End Function
    ''' <summary>
    ''' Recreates ins_compute_result with the layout SJ0239to0240 used, except that position widens
    ''' from 20 to 50 characters. The old rows are again not read, so the table starts empty.
    ''' </summary>
    Private Function SJ0243to0244(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String
        sql = "drop table ins_compute_result"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table ins_compute_result " & _
            "(id                   int                  null," & _
            "pid                  int                  null," & _
            "floorfrom            int                  null," & _
            "floorto              int                  null," & _
            "papername            nvarchar(20)         null," & _
            "cptclass             nvarchar(30)         null," & _
            "fno                  int                  null," & _
            "fid                  int                  null," & _
            "name                 nvarchar(50)         null, " & _
            "position             nvarchar(50)         null," & _
            "formula              nvarchar(500)        null," & _
            "result               nvarchar(20)         null," & _
            "pfid                 int                  null," & _
            "orderid              int                  null," & _
            "remark               nvarchar(50)         null )"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Drops CAD_Save_bsf and creates it with three columns. The drop's result is ignored, so a
    ''' project without the table still reaches the create; only a failed create returns False.
    ''' </summary>
    Private Function SJ0244to0245(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String

        sql = "drop table CAD_Save_bsf"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table CAD_Save_bsf " & _
            "( id                   int                  null," & _
            "gj_name              nvarchar(20)         null," & _
            "bsfStr               nvarchar(20)         null)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Introduces dictionary type 21 and property rows that use it. It converts Lay_cpt_item to a
    ''' five-column layout alongside a new lay_Param table, and gives matching existing instance
    ''' items a property value. Dictionary rows 115 to 126 hold an empty entry, then the same text
    ''' later used as the property default, then grade labels C15 to C60. Only the last of these
    ''' inserts is checked.
    ''' </summary>
    Private Function SJ0245to0246(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into prj_type_dict values(115,21,'')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(116,21,'随工程设置')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(117,21,'C15')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(118,21,'C20')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(119,21,'C25')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(120,21,'C30')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(121,21,'C35')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(122,21,'C40')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(123,21,'C45')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(124,21,'C50')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(125,21,'C55')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(126,21,'C60')"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If
        ' Properties 166 to 173 carry 21 in the fifth column, the same number as the new
        ' dictionary type. All but the row for pid 2 default to the text of dictionary entry 116;
        ' that row defaults to an empty string.
        sql = "insert into pub_cpt_property values(1,166,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(2,167,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(55,168,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(12,169,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_property values(13,170,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(41,171,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(60,172,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(17,173,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        Dim ds As DataSet = Nothing
        ' The old Lay_cpt_item rows stay in ds across the drop and the recreate, and are then
        ' copied back.
        sql = "select * from Lay_cpt_item"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds)
        sql = "drop table lay_cpt_item"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table lay_Param " & _
            "(  pid                  int                  not null," & _
            "name                 nvarchar(20)         null," & _
            "Value                nvarchar(15)         null," & _
            "IsProper             int                  null)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If
        sql = "create table Lay_cpt_item " & _
            "(pid                  int                  null," & _
            "id1                  int                  null," & _
            "id2                  int                  null," & _
            "id3                  int                  null," & _
            "id4                  int                  null)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)


        ' Each old row keeps its first four values, and the new id4 column is set to 0. For
        ' example, an old row (7, 1, 2, 3) becomes (7, 1, 2, 3, 0).
        If ds Is Nothing = False Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                sql = "insert into lay_cpt_item values(?,?,?,?,?)"
                db.SqlParameters.Clear()
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(0))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(1))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(2))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(3))
                db.SqlParameters.Add(0)
                If db.ExecSQLPara(sql) = False Then
                    Return False
                End If
            Next
        End If
        ds = Nothing
        ' Selects instance items whose template item has one of eight pid values;
        ' ins_cpt_item.pub_id links each item to pub_cpt_item.id. Each selected item then gets a
        ' property row with the new name and default text.
        sql = "select a.id from ins_cpt_item a,pub_cpt_item b  " & _
            "where (b.pid=1 or b.pid=5 or b.pid=6 or b.pid=12 or b.pid=13 or b.pid=17 or b.pid=41 or b.pid=60) and b.id=a.pub_id"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds)
        If ds Is Nothing = False Then
            ' GetTableNextID is read once, and the first successful insert uses that value itself,
            ' not the value plus one.
            Dim proid As Integer = Func.DBOperationClass.GetTableNextID("ins_cpt_item_property")
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                sql = "insert into ins_cpt_item_property values(?,?,'砼强度','随工程设置')"
                db.SqlParameters.Clear()
                db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("id")))
                db.SqlParameters.Add(proid)
                ' proid rises only after a successful insert, so a failed row does not use up an
                ' id. Starting at 300, the sequence success, failure, success writes ids 300 and
                ' 301.
                If db.ExecSQLPara(sql) = False Then
                    Continue For
                End If
                proid = proid + 1
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Extends the previous step to more template classes. It rebuilds ins_compute_result with a
    ''' TQD column while keeping its rows, and adds the prj_cpt_TQD2 table of defaults. It also
    ''' rebuilds prj_cpt_GirderTJ with a bjcs column and gives pid 24 items a property with default
    ''' 2800. The first three properties default to text and the rest to empty strings.
    ''' </summary>
    Private Function SJ0246to0247(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into pub_cpt_property values(18,174,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(5,175,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(6,176,'砼强度','随工程设置',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(14,177,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(15,178,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(16,179,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(61,180,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(31,181,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(32,182,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(33,183,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(34,184,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(57,185,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(59,186,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(63,187,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(58,188,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(10,189,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(62,190,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(36,191,'砼强度','',21,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        Dim ds As DataSet = Nothing
        ' The pids listed here match those given properties 174 to 191 above, except 5 and 6,
        ' which the query in SJ0245to0246 already covered.
        sql = "select a.id from ins_cpt_item a,pub_cpt_item b " & _
            " where (b.pid=18 or b.pid=14 or b.pid=15 or b.pid=16 or b.pid=61 or b.pid=31 or b.pid=32 or b.pid=33 " & _
            "or b.pid=34 or b.pid=57 or b.pid=59 or b.pid=63 or b.pid=58 or b.pid=10 or b.pid=62 or b.pid=36) and b.id=a.pub_id"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds)
        If ds Is Nothing = False Then
            Dim proid1 As Integer = Func.DBOperationClass.GetTableNextID("ins_cpt_item_property")
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                sql = "insert into ins_cpt_item_property values(?,?,'砼强度','随工程设置')"
                db.SqlParameters.Clear()
                db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("id")))
                db.SqlParameters.Add(proid1)
                ' As in SJ0245to0246, the id advances only when an insert succeeds.
                If db.ExecSQLPara(sql) = False Then
                    Continue For
                End If
                proid1 = proid1 + 1
            Next
        End If

        ds = Nothing
        ' Here the existing rows are read first and written back after the recreate. SJ0239to0240
        ' and SJ0243to0244, by contrast, start the table empty.
        sql = "select * from ins_compute_result"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds)
        sql = "drop table ins_compute_result"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "create table ins_compute_result " & _
            "(id                   int                  null," & _
            "pid                  int                  null," & _
            "floorfrom            int                  null," & _
            "floorto              int                  null," & _
            "papername            nvarchar(20)         null," & _
            "cptclass             nvarchar(30)         null," & _
            "fno                  int                  null," & _
            "fid                  int                  null," & _
            "name                 nvarchar(50)         null," & _
            "position             nvarchar(50)         null," & _
            "formula              nvarchar(500)        null," & _
            "result               nvarchar(20)         null," & _
            "pfid                 int                  null," & _
            "orderid              int                  null," & _
            "remark               nvarchar(50)         null," & _
            "TQD                  nvarchar(10)         null)"

        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If
        If ds Is Nothing = False Then
            ' Sixteen markers: the fifteen old columns copied by position, plus an empty string
            ' for TQD. A failed insert returns False with the table partly refilled.
            sql = "insert into ins_compute_result values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                db.SqlParameters.Clear()
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(0))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(1))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(2))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(3))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(4))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(5))

                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(6))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(7))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(8))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(9))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(10))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(11))

                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(12))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(13))
                db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(14))

                db.SqlParameters.Add("")
                If db.ExecSQLPara(sql) = False Then
                    Return False
                End If
            Next
        End If


        ' prj_cpt_TQD2 is new in this step. If its create fails, the step stops before the default
        ' rows, the GirderTJ rebuild and the pid 24 property.
        sql = "create table prj_cpt_TQD2 " & _
            "(cptclass             nvarchar(20)         not null," & _
            "tqd                  nvarchar(10)         not null," & _
            "remark               nvarchar(10)         not null)"
        db.SqlParameters.Clear()
        If db.ExecSQLPara(sql) = False Then
            Return False
        End If

        ' Fifteen default rows each pair a class label with a grade label and an empty remark. The
        ' remark column is NOT NULL, so it needs the empty string rather than NULL.
        sql = "insert into prj_cpt_TQD2 values ('基础梁','C30','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('独立基础(承台)','C30','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('条形基础(桩承台)','C30','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('满堂基础(桩承台)','C30','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('集水井','C30','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('底板后浇带','C35','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('梁板墙后浇带','C35','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('构造柱','C20','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('墙构造柱','C20','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('圈梁','C20','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('过梁','C20','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('反梁','C20','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('窗台','C20','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('栏板','C20','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_cpt_TQD2 values ('空调板','C20','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' Only the first prj_cpt_GirderTJ row carries over: its three values are copied and bjcs
        ' is set to 500. Rows(0) requires the old table to hold at least one row; with none, the
        ' indexer throws after the table has already been dropped.
        sql = "select * from prj_cpt_GirderTJ"
        ds = Nothing
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds)
        sql = "drop table prj_cpt_GirderTJ"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table prj_cpt_GirderTJ " & _
            "(hntqd                int                  not null," & _
            "xs                   float                not null," & _
            "pj                   float                not null," & _
            "bjcs                 float                null)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_cpt_GirderTJ values(?,?,?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(0))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(1))
        db.SqlParameters.Add(ds.Tables(0).Rows(0).Item(2))
        db.SqlParameters.Add(500)
        db.ExecSQLPara(sql)

        ' Property 192 for pid 24 defaults to the text '2800'. Each existing pid 24 instance item
        ' then gets a matching row with the integer 2800 as its value.
        sql = "insert into pub_cpt_property values(24,192,'吊顶高度(mm)','2800',0,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "select b.id from pub_cpt_item a,ins_cpt_item b where a.pid=24 and b.pub_id=a.id"
        db.SqlParameters.Clear()
        ' ds is passed again without a reset; when no pid 24 instance item exists, the check below
        ' returns True.
        db.QueryInterfacePara(sql, ds)
        If ds.Tables(0).Rows.Count = 0 Then
            Return True
        End If
        sql = "insert into ins_cpt_item_property values(?,?,?,?)"
        ' In this loop proid advances after every insert, whatever the result, unlike the two
        ' loops earlier in this step.
        Dim proid As Integer = Func.DBOperationClass.GetTableNextID("ins_cpt_item_property")

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            db.SqlParameters.Clear()
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(0))
            db.SqlParameters.Add(proid)
            db.SqlParameters.Add("吊顶高度(mm)")
            db.SqlParameters.Add(2800)

            db.ExecSQLPara(sql)
            proid = proid + 1
        Next
        Return True
    End Function
    ''' <summary>
    ''' Adds property 193 to pid 25, a pub_cpt_addparam row 671/44 with the same label and default
    ''' '100', and count row 671 under pid 33. The addparam insert is parameterised. Its six values
    ''' follow the same order as the literal addparam insert in SJ0235to0236: owner id, parameter
    ''' id, label, default text, 0 and 1.
    ''' </summary>
    Private Function SJ0247to0248(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into pub_cpt_property values(25,193,'下翻高度(mm)','100',0,1,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_addparam values(?,?,?,?,?,?)"
        db.SqlParameters.Clear()
        db.SqlParameters.Add(671)
        db.SqlParameters.Add(44)
        db.SqlParameters.Add("下翻高度(mm)")
        db.SqlParameters.Add("100")
        db.SqlParameters.Add(0)
        db.SqlParameters.Add(1)
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(33,671,'下翻面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        Return True
    End Function
    ''' <summary>
    ''' Adds two properties to pid 63 with defaults '0.33' and '4000', plus three count rows, 672 to
    ''' 674, under pid 98. It then writes those two values for every template item of pid 63. Unlike
    ''' the other steps that add per-item values, it writes pub_cpt_item_property, keyed by
    ''' pub_cpt_item ids, instead of ins_cpt_item_property.
    ''' </summary>
    Private Function SJ0248to0249(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into pub_cpt_property values(63,193,'土方放坡系数','0.33',0,1,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(63,194,'土方起坡高度(mm)','4000',0,1,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(98,672,'放坡体积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(98,673,'回填体积(无地下室)',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(98,674,'回填体积(地下室外侧)',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "select id from pub_cpt_item where pid=63"
        db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        db.QueryInterfacePara(sql, ds, Nothing)
        ' With no pid 63 template items, the step ends here with True.
        If ds.Tables(0).Rows.Count = 0 Then
            Return True
        End If
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into pub_cpt_item_property values(?,?,?,?,?)"
            ' The next id is fetched again before each insert rather than counted up locally, so
            ' the two rows written in one pass take their ids from two separate GetTableNextID
            ' calls. Each row has five values, the last an empty string.
            Dim proID As Integer = Func.DBOperationClass.GetTableNextID("pub_cpt_item_property")
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(0)))
            db.SqlParameters.Add(proID)
            db.SqlParameters.Add("土方放坡系数")
            db.SqlParameters.Add("0.33")
            db.SqlParameters.Add("")
            db.ExecSQLPara(sql)
            sql = "insert into pub_cpt_item_property values(?,?,?,?,?)"
            proID = Func.DBOperationClass.GetTableNextID("pub_cpt_item_property")
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(0)))
            db.SqlParameters.Add(proID)
            db.SqlParameters.Add("土方起坡高度(mm)")
            db.SqlParameters.Add("4000")
            db.SqlParameters.Add("")
            db.ExecSQLPara(sql)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Drops pub_cpt_countrule and creates it empty with two NOT NULL columns. No rows are carried
    ''' over or added, and neither statement's result is checked.
    ''' </summary>
    Private Function SJ0249to0250(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "drop table pub_cpt_countrule "
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "create table pub_cpt_countrule " & _
            "(pid                  int                  not null," & _
            "calcrule             nvarchar(100)        not null)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        Return True
    End Function
    ''' <summary>
    ''' Adds count rows 675 and 676, which share one label, under pids 68 and 57.
    ''' </summary>
    Private Function SJ0250to0251(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into pub_cpt_count values(68,675,'梁保温(不含底面)',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(57,676,'梁保温(不含底面)',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        Return True
    End Function
    ''' <summary>
    ''' Recreates pub_cpt_count_proper with five columns and fills it from the default database
    ''' through LoadData. It copies row by row with its own five-value insert instead of InsertData,
    ''' so no delete runs first and a failed row does not stop the ones after it.
    ''' </summary>
    Private Function SJ0251to0252(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String

        sql = "drop table pub_cpt_count_proper"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "create table pub_cpt_count_proper " & _
            "(id                   int                  not null," & _
            "pid                  int                  not null," & _
            "Unit                 nvarchar(10)         null," & _
            "isAddfloor           int                  null," & _
            "keyWord              nvarchar(20)         null)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        Dim ds As DataSet = Nothing

        LoadData("pub_cpt_count_proper", ds)
        sql = "insert into pub_cpt_count_proper  values(?,?,?,?,?)"
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            db.SqlParameters.Clear()
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(0))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(1))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(2))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(3))
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item(4))
            db.ExecSQLPara(sql)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Adds template class 65 and the rows that go with it. These are its property, graphy 101 with
    ''' two parameters, defined counts 1073 to 1075, and count rows 677 to 679 under graphy 101.
    ''' Fnos 832 to 834 are linked to the class, with layer, sub-layer, fno, style, pen and brush
    ''' rows for them. SJ0254to0255 later adds prj_paper_fno rows for the same three fnos.
    ''' </summary>
    Private Function SJ0252to0253(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String
        sql = "insert into pub_cpt_class values(10,65,'腰线','YX','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(65,166,'楼层 顶标高(mm)','取层高',0,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy values(65,101,'矩形','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(101,1,0,0,200)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(101,2,0,0,100)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "INSERT INTO pub_class_DeFinedCount VALUES(65, 1073, '异形体积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "INSERT INTO pub_class_DeFinedCount VALUES(65, 1074, '异形模板',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "INSERT INTO pub_class_DeFinedCount VALUES(65, 1075, '异形粉刷',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_count values(101,677,'腰线体积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(101,678,'腰线模板',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(101,679,'腰线粉刷',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)


        sql = "insert into pub_class_fno values(65,832)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_class_fno values(65,833)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_class_fno values(65,834)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' Layer 76 and sub-layer 63 both use the class's name as their layer name, and
        ' prj_layer_fno ids 89 to 91 map that name to fnos 832 to 834.
        sql = "insert into prj_layer(id, name, parentname, layername)" & _
            "values(76, '腰线', '杂项','腰线')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_sub(id, name, pencode, layername)" & _
                "values(63, '腰线', 1, '腰线')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_fno(id, name, fno)values(89, '腰线', 832)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_fno(id, name, fno)values(90, '腰线', 833)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_fno(id, name, fno)values(91, '腰线', 834)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_style(fno, selected, usestyle, labelneed)values(832, 1, 0, 0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_style(fno, selected, usestyle, labelneed)values(833, 1, 0, 0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_style(fno, selected, usestyle, labelneed)values(834, 1, 0, 0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' Each of the three fnos gets pens id 1 and id 2 with the same two colours; only fno 833
        ' also gets brush rows.
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)values(832, 1, 1, 128, 128, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)values(832, 2, 1, 0, 0, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)values(833, 1, 1, 128, 128, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)values(833, 2, 1, 0, 0, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)values(834, 1, 1, 128, 128, 192)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)values(834, 2, 1, 0, 0, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_brush(fno, id,brushPattern, brushforecolorr, brushforecolorg, brushforecolorb" & _
            ",brushbackcolorr,brushbackcolorg,brushbackcolorb)values(833, 1, 2, 128, 128, 192,0,0,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_brush(fno, id,brushPattern, brushforecolorr, brushforecolorg, brushforecolorb" & _
            ",brushbackcolorr,brushbackcolorg,brushbackcolorb)values(833, 2, 2, 0, 0, 255,0,0,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        Return True
    End Function
    ''' <summary>
    ''' Adds property 196 to pid 32 with an empty default. It replaces property 64 with a new label
    ''' and default '-800', deleting first so that id 64 is not doubled. Every pid 32 instance item
    ''' then gets an empty value for the new property.
    ''' </summary>
    Private Function SJ0253to0254(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String
        sql = "insert into pub_cpt_property values(32,196,'基础底绝对标高(mm)','',11,2,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from pub_cpt_property where id=64"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(32,64,'基础顶绝对标高(mm)','-800',11,2,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        Dim ds As DataSet = Nothing
        sql = "select b.id from pub_cpt_item a,ins_cpt_item b where a.pid=32 and a.id=b.pub_id"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds)
        ' With no pid 32 instance items, the step ends here with True.
        If ds.Tables(0).Rows.Count = 0 Then
            Return True
        End If
        ' Ids run upward from GetTableNextID, one per item, whatever the result of each insert.
        Dim proid As Integer = Func.DBOperationClass.GetTableNextID("ins_cpt_item_property")
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into ins_cpt_item_property values(?,?,'基础底绝对标高(mm)','')"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(ds.Tables(0).Rows(i).Item("id"))
            db.SqlParameters.Add(proid)
            db.ExecSQLPara(sql)
            proid = proid + 1
        Next
    End Function
    ''' <summary>
    ''' Adds prj_paper_fno rows 74 to 76, each with 3 in the first column, for the fnos 832 to 834
    ''' created by SJ0252to0253.
    ''' </summary>
    Private Function SJ0254to0255(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String

        sql = "insert into prj_paper_fno values(3,74,832)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_paper_fno values(3,75,833)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_paper_fno values(3,76,834)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        Return True
    End Function
    ''' <summary>
    ''' Does for pids 33, 34 and 59 what SJ0253to0254 did for pid 32. It adds properties 197 to 199
    ''' with empty defaults and replaces properties 69, 74 and 142 with default '-800'. Each
    ''' instance item of those pids gets an empty value.
    ''' </summary>
    Private Function SJ0255to0256(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String
        sql = "insert into pub_cpt_property values(33,197,'基础底绝对标高(mm)','',11,2,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(34,198,'基础底绝对标高(mm)','',11,2,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(59,199,'基础底绝对标高(mm)','',11,2,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "delete from pub_cpt_property where id=69"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(33,69,'基础顶绝对标高(mm)','-800',11,2,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "delete from pub_cpt_property where id=74"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(34,74,'基础顶绝对标高(mm)','-800',11,2,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "delete from pub_cpt_property where id=142"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_property values(59,142,'基础顶绝对标高(mm)','-800',11,2,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' In VB, aryPid(2) declares three elements, indexes 0 to 2, one per pid.
        Dim aryPid(2) As Integer
        aryPid(0) = 33
        aryPid(1) = 34
        aryPid(2) = 59

        For i As Integer = 0 To aryPid.Length - 1
            Dim ds As DataSet = Nothing
            ' The pid goes in as a parameter, so one query text serves all three groups.
            sql = "select b.id from pub_cpt_item a,ins_cpt_item b where a.pid=? and a.id=b.pub_id"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(aryPid(i))
            db.QueryInterfacePara(sql, ds)
            If ds.Tables(0).Rows.Count = 0 Then
                Continue For
            End If
            ' GetTableNextID is called once per pid group, after the previous group's inserts, and
            ' proid counts up within the group. A group with no instance items is skipped before
            ' the call.
            Dim proid As Integer = Func.DBOperationClass.GetTableNextID("ins_cpt_item_property")
            For j As Integer = 0 To ds.Tables(0).Rows.Count - 1
                sql = "insert into ins_cpt_item_property values(?,?,'基础底绝对标高(mm)','')"
                db.SqlParameters.Clear()
                db.SqlParameters.Add(ds.Tables(0).Rows(j).Item("id"))
                db.SqlParameters.Add(proid)
                db.ExecSQLPara(sql)
                proid = proid + 1
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Adds a remark property with an empty default to 57 template pids, ids 200 to 256, and an
    ''' empty remark value to every instance item. aryStr(56) holds 57 statements, indexes 0 to 56,
    ''' and each runs with its result ignored.
    ''' </summary>
    Private Function SJ0256to0257(ByVal db As SqlDB.DbClass) As Boolean
        Dim aryStr(56) As String
        aryStr(0) = "insert into pub_cpt_property values(1,200,'备注','',0,0,0)"
        aryStr(1) = "insert into pub_cpt_property values(2,201,'备注','',0,0,0)"
        aryStr(2) = "insert into pub_cpt_property values(3,202,'备注','',0,0,0)"
        aryStr(3) = "insert into pub_cpt_property values(4,203,'备注','',0,0,0)"
        aryStr(4) = "insert into pub_cpt_property values(5,204,'备注','',0,0,0)"
        aryStr(5) = "insert into pub_cpt_property values(6,205,'备注','',0,0,0)"
        aryStr(6) = "insert into pub_cpt_property values(9,206,'备注','',0,0,0)"
        aryStr(7) = "insert into pub_cpt_property values(10,207,'备注','',0,0,0)"
        aryStr(8) = "insert into pub_cpt_property values(11,208,'备注','',0,0,0)"
        aryStr(9) = "insert into pub_cpt_property values(12,209,'备注','',0,0,0)"
        aryStr(10) = "insert into pub_cpt_property values(13,210,'备注','',0,0,0)"
        aryStr(11) = "insert into pub_cpt_property values(14,211,'备注','',0,0,0)"
        aryStr(12) = "insert into pub_cpt_property values(15,212,'备注','',0,0,0)"
        aryStr(13) = "insert into pub_cpt_property values(16,213,'备注','',0,0,0)"
        aryStr(14) = "insert into pub_cpt_property values(17,214,'备注','',0,0,0)"
        aryStr(15) = "insert into pub_cpt_property values(18,215,'备注','',0,0,0)"
        aryStr(16) = "insert into pub_cpt_property values(19,216,'备注','',0,0,0)"
        aryStr(17) = "insert into pub_cpt_property values(20,217,'备注','',0,0,0)"
        aryStr(18) = "insert into pub_cpt_property values(21,218,'备注','',0,0,0)"
        aryStr(19) = "insert into pub_cpt_property values(22,219,'备注','',0,0,0)"
        aryStr(20) = "insert into pub_cpt_property values(23,220,'备注','',0,0,0)"
        aryStr(21) = "insert into pub_cpt_property values(24,221,'备注','',0,0,0)"
        aryStr(22) = "insert into pub_cpt_property values(25,222,'备注','',0,0,0)"
        aryStr(23) = "insert into pub_cpt_property values(26,223,'备注','',0,0,0)"
        aryStr(24) = "insert into pub_cpt_property values(27,224,'备注','',0,0,0)"
        aryStr(25) = "insert into pub_cpt_property values(28,225,'备注','',0,0,0)"
        aryStr(26) = "insert into pub_cpt_property values(31,226,'备注','',0,0,0)"
        aryStr(27) = "insert into pub_cpt_property values(32,227,'备注','',0,0,0)"
        aryStr(28) = "insert into pub_cpt_property values(33,228,'备注','',0,0,0)"
        aryStr(29) = "insert into pub_cpt_property values(34,229,'备注','',0,0,0)"
        aryStr(30) = "insert into pub_cpt_property values(35,230,'备注','',0,0,0)"
        aryStr(31) = "insert into pub_cpt_property values(36,231,'备注','',0,0,0)"
        aryStr(32) = "insert into pub_cpt_property values(37,232,'备注','',0,0,0)"
        aryStr(33) = "insert into pub_cpt_property values(38,233,'备注','',0,0,0)"
        aryStr(34) = "insert into pub_cpt_property values(39,234,'备注','',0,0,0)"
        aryStr(35) = "insert into pub_cpt_property values(40,235,'备注','',0,0,0)"
        aryStr(36) = "insert into pub_cpt_property values(41,236,'备注','',0,0,0)"
        aryStr(37) = "insert into pub_cpt_property values(42,237,'备注','',0,0,0)"
        aryStr(38) = "insert into pub_cpt_property values(43,238,'备注','',0,0,0)"
        aryStr(39) = "insert into pub_cpt_property values(45,239,'备注','',0,0,0)"
        aryStr(40) = "insert into pub_cpt_property values(48,240,'备注','',0,0,0)"
        aryStr(41) = "insert into pub_cpt_property values(49,241,'备注','',0,0,0)"
        aryStr(42) = "insert into pub_cpt_property values(50,242,'备注','',0,0,0)"
        aryStr(43) = "insert into pub_cpt_property values(51,243,'备注','',0,0,0)"
        aryStr(44) = "insert into pub_cpt_property values(52,244,'备注','',0,0,0)"
        aryStr(45) = "insert into pub_cpt_property values(53,245,'备注','',0,0,0)"
        aryStr(46) = "insert into pub_cpt_property values(54,246,'备注','',0,0,0)"
        aryStr(47) = "insert into pub_cpt_property values(55,247,'备注','',0,0,0)"
        aryStr(48) = "insert into pub_cpt_property values(56,248,'备注','',0,0,0)"
        aryStr(49) = "insert into pub_cpt_property values(57,249,'备注','',0,0,0)"
        aryStr(50) = "insert into pub_cpt_property values(58,250,'备注','',0,0,0)"
        aryStr(51) = "insert into pub_cpt_property values(59,251,'备注','',0,0,0)"
        aryStr(52) = "insert into pub_cpt_property values(60,252,'备注','',0,0,0)"
        aryStr(53) = "insert into pub_cpt_property values(61,253,'备注','',0,0,0)"
        aryStr(54) = "insert into pub_cpt_property values(62,254,'备注','',0,0,0)"
        aryStr(55) = "insert into pub_cpt_property values(63,255,'备注','',0,0,0)"
        aryStr(56) = "insert into pub_cpt_property values(65,256,'备注','',0,0,0)"

        Dim sql As String = ""
        For i As Integer = 0 To aryStr.Length - 1
            sql = aryStr(i)
            db.SqlParameters.Clear()
            db.ExecSQLPara(sql)
        Next

        Dim ds As DataSet = Nothing
        ' All instance items are selected, with no pid filter, ordered by id so that property ids
        ' are handed out in item order. With a next id of 900, items 4, 7 and 12 get 900, 901 and
        ' 902.
        sql = "select id from ins_cpt_item order by id"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds)

        If ds.Tables(0).Rows.Count = 0 Then
            Return True
        End If

        Dim proid As Integer = Func.DBOperationClass.GetTableNextID("ins_cpt_item_property")

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into ins_cpt_item_property values(?,?,'备注','')"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("id")))
            db.SqlParameters.Add(proid)
            db.ExecSQLPara(sql)
            proid = proid + 1
        Next
        Return True
    End Function
    ''' <summary>
    ''' Redefines class 18 under parent 4 along with its layer records, and adds fnos 404 and 405
    ''' with styles, pens, class links and paper links. It then copies from the default database the
    ''' pid 18 graphies, the graphy parameters and count rows for pids 102 to 120, and the pid 22
    ''' count rows. Each set is first deleted in the project, so the project ends with exactly the
    ''' default rows for those keys. Last, it adds Prj_TQD_CPTType row 24.
    ''' </summary>
    Private Function SJ0257to0258(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String
        ' Delete then insert replaces class 18, layer 25 and sub-layer 16 while keeping their ids.
        sql = "delete from pub_cpt_class where id=18"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_class values(4,18,'楼梯','LT','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "delete from prj_layer where id=25"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer values(25, '楼梯', '板,楼梯', '板,楼梯')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "delete from prj_layer_sub where id=16"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_sub values(16, '楼梯', 1, '板,楼梯')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_fno(id, name, fno) values(92, '楼梯', 404)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_fno(id, name, fno) values(93, '楼梯', 405)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_style(fno, selected, usestyle, labelneed) values(404, 1, 0, 0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_style(fno, selected, usestyle, labelneed) values(405, 1, 0, 0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb) values(404, 1, 1, 0, 255, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb) values(404, 2, 1, 0, 0, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb) values(405, 1, 1, 0, 255, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb) values(405, 2, 1, 0, 0, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_class_fno values(18,404)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_class_fno values(18,405)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_paper_fno values(2,77,404)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_paper_fno values(2,78,405)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' dbsys is a second connection to the default database, used for the four reads below. It
        ' is disposed after the last read, once those rows are already in ds.
        Dim dbsys As New SqlDB.DbClass
        dbsys.DbLogin(SysPath & "\data\default\\MainDB.sdf", "DB_PASSWORD")
        Dim ds As DataSet = Nothing
        sql = "delete from pub_cpt_graphy where pid=18"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "select * from pub_cpt_graphy where pid=18"
        dbsys.SqlParameters.Clear()
        dbsys.QueryInterfacePara(sql, ds)

        ' CInt and CStr throw on DBNull, so a default-database row with an empty column would stop
        ' the step partway through, after that set's delete has run.
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into pub_cpt_graphy values(?,?,?,?)"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(0)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(1)))
            db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item(2)))
            db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item(3)))
            db.ExecSQLPara(sql)
        Next

        ' The range 102 to 120 includes both ends. The delete and the read use the same range, so
        ' rows outside it are left unchanged.
        sql = "delete from pub_cpt_graphy_param where pid>=102 and pid<=120"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "select * from pub_cpt_graphy_param where pid>=102 and pid<=120"
        dbsys.SqlParameters.Clear()
        dbsys.QueryInterfacePara(sql, ds)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into pub_cpt_graphy_param values(?,?,?,?,?)"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(0)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(1)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(2)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(3)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(4)))
            db.ExecSQLPara(sql)
        Next

        sql = "delete from pub_cpt_count where pid=22"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "select * from pub_cpt_count where pid=22"
        dbsys.SqlParameters.Clear()
        dbsys.QueryInterfacePara(sql, ds)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into pub_cpt_count values(?,?,?,?)"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(0)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(1)))
            db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item(2)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(3)))
            db.ExecSQLPara(sql)
        Next

        sql = "delete from pub_cpt_count where pid>=102 and pid<=120"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "select * from pub_cpt_count where pid>=102 and pid<=120"
        dbsys.SqlParameters.Clear()
        dbsys.QueryInterfacePara(sql, ds)
        dbsys.Dispose()
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into pub_cpt_count values(?,?,?,?)"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(0)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(1)))
            db.SqlParameters.Add(CStr(ds.Tables(0).Rows(i).Item(2)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(3)))
            db.ExecSQLPara(sql)
        Next

        sql = "insert into Prj_TQD_CPTType(id,type, class, countitem) values(24,'梁板','楼梯','楼梯混凝土')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        Return True
    End Function
    ''' <summary>
    ''' Replaces the graphy parameters of pids 24 and 27 with the default database's. Each template
    ''' item of graphy type 24 or 27 then gets a third parameter copied from its stored value.
    ''' Finally, the step replaces property 119 and adds dictionary entry 127 under type 22.
    ''' </summary>
    Private Function SJ0259to0260(ByVal db As SqlDB.DbClass) As Boolean
        Dim ds As DataSet = Nothing
        Dim dbsys As SqlDB.DbClass
        Dim sql As String = "delete from pub_cpt_graphy_param where pid=24 or pid=27"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        dbsys = New SqlDB.DbClass
        dbsys.DbLogin(SysPath & "\data\default\\MainDB.sdf", "DB_PASSWORD")
        sql = "select * from pub_cpt_graphy_param where pid=24 or pid=27"
        dbsys.SqlParameters.Clear()
        dbsys.QueryInterfacePara(sql, ds)
        ' dbsys serves only this one read and is disposed before the inserts.
        dbsys.Dispose()
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            sql = "insert into pub_cpt_graphy_param values(?,?,?,?,?)"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(0)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(1)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(2)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(3)))
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item(4)))
            db.ExecSQLPara(sql)
        Next

        ' ds is passed again without a reset, this time for the ids of items with graphy type 24
        ' or 27.
        sql = "select id from pub_cpt_item where graphytype=24 or graphytype=27"
        db.SqlParameters.Clear()
        db.QueryInterfacePara(sql, ds)
        Dim ds2 As DataSet = Nothing
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ds2 = Nothing
            sql = "select value from pub_cpt_item_param  where pid=?"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("id")))
            db.QueryInterfacePara(sql, ds2)
            ' Items with no parameter rows get nothing. For the others, the first row returned
            ' supplies the value. The query has no ORDER BY, so that row follows the table's
            ' return order, and CInt throws if the value text is not a number.
            If ds2.Tables(0).Rows.Count = 0 Then
                Continue For
            End If
            sql = "insert into pub_cpt_item_param values (?,?,?)"
            db.SqlParameters.Clear()
            db.SqlParameters.Add(CInt(ds.Tables(0).Rows(i).Item("id")))
            ' The new row uses parameter index 3 with the copied value; an item whose first value
            ' is 240 gains the row (id, 3, 240).
            db.SqlParameters.Add(3)
            db.SqlParameters.Add(CInt(ds2.Tables(0).Rows(0).Item("value")))
            db.ExecSQLPara(sql)
        Next

        sql = "delete from pub_cpt_property where id=119"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        ' The new default of property 119 is the same text as dictionary entry 127, and both carry
        ' 22 as their type number.
        sql = "insert into pub_cpt_property values(52,119,'楼层 底标高(mm)','取满堂基底',22,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_type_dict values(127,22,'取满堂基底')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        Return True
    End Function
    ''' <summary>
    ''' Adds graphies 121 (under 14) and 122 (under 16), each with two parameters. It also adds
    ''' count rows 872 to 875, whose first value is the graphy id. No result is checked.
    ''' </summary>
    Private Function SJ0260to0261(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""

        sql = "insert into pub_cpt_graphy VALUES (14,121,'矩形','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy VALUES (16,122,'矩形','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_graphy_param values(121,1,0,0,200)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(121,2,0,0,200)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(122,1,0,0,200)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(122,2,0,0,90)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_count values(121,874,'圈梁体积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(121,875,'圈梁模板',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(122,872,'过梁体积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(122,873,'过梁模板',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Adds one pub_cpt_addparam row for 657 with parameter id 84. Its default 100 is written as a
    ''' number, while the other addparam inserts pass the default as quoted text.
    ''' </summary>
    Private Function SJ0261to0262(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into pub_cpt_addparam values(657,84,'卷起高度',100,0,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Adds a single count row, id 874, under pid 52.
    ''' </summary>
    Private Function SJ0262to0263(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "insert into pub_cpt_count values(52,874,'梁侧含反梁装饰',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Adds template class 66 with code MLC, with seven properties, 257 to 263, whose defaults are
    ''' numeric text. It adds graphies 123 and 124 with four and five parameters, and five count
    ''' rows under each (875 to 879 and 880 to 884). Layer 77 and sub-layer 65 with pen code 11
    ''' follow, then pens 11 and 12 for fnos 501 to 503. Last come the links from class 66 to those
    ''' three fnos.
    ''' </summary>
    Private Function SJ0263to0264(ByVal db As SqlDB.DbClass) As Boolean
        Dim sql As String = ""
        sql = "INSERT INTO pub_cpt_class VALUES(5, 66, '门联窗','MLC','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = " insert into pub_cpt_property values(66,257,'楼层 底标高(mm)','0',0,1,0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_property values(66,258,'门宽(mm)','800',0,1,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_property values(66,259,'门高(mm)','2100',0,1,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_property values(66,260,'窗宽(mm)','1600',0,1,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_property values(66,261,'窗高(mm)','1100',0,1,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_property values(66,262,'框厚(mm)','100',0,1,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_property values(66,263,'内侧宽度(mm)','70',0,1,1)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_graphy VALUES (66,123,'单边联窗','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_graphy VALUES (66,124,'双边联窗','')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' Parameter indexes run from 1 to 4 for graphy 123 and from 1 to 5 for graphy 124, with
        ' the value in the last column.
        sql = "insert into pub_cpt_graphy_param values(123,1,0,0,1600)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(123,2,0,0,800)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(123,3,0,0,1000)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(123,4,0,0,1600)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_graphy_param values(124,1,0,0,800)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(124,2,0,0,800)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(124,3,0,0,800)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(124,4,0,0,1000)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_graphy_param values(124,5,0,0,1600)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_count values(123,875,'门面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(123,876,'窗面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(123,877,'门联窗面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(123,878,'固定面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(123,879,'门联窗数量',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_cpt_count values(124,880,'门面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(124,881,'窗面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(124,882,'门联窗面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(124,883,'固定面积',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_cpt_count values(124,884,'门联窗数量',0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into prj_layer(id, name, parentname, layername)" & _
             "values(77, '门联窗', '门窗洞', '门窗洞')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_sub(id, name, pencode, layername)" & _
             "values(65, '门联窗', 11, '门窗洞')"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        ' Pen id 11 equals the pen code 11 given to sub-layer 65 just above. Each of the three
        ' fnos gets pens 11 and 12.
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(501, 11, 1, 0, 255, 0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(501, 12, 1, 0, 0, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
           "values(502, 11, 1, 0, 255, 0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(502, 12, 1, 0, 0, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
           "values(503, 11, 1, 0, 255, 0)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into prj_layer_pen(fno, id, penwidth, pencolorr, pencolorg, pencolorb)" & _
            "values(503, 12, 1, 0, 0, 255)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_class_fno values(66,501)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)

        sql = "insert into pub_class_fno values(66,502)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
        sql = "insert into pub_class_fno values(66,503)"
        db.SqlParameters.Clear()
        db.ExecSQLPara(sql)
    End Function
    ''' <summary>
    ''' Reads the number stored in the default database's prj_project over a short-lived connection,
    ''' and returns "0" if the query fails. Only the first row is read, so the table must hold at
    ''' least one row, and CStr throws if that row's no value is DBNull. SJProject treats this
    ''' number as the target the project is upgraded to.
    ''' </summary>
    Private Function GetLastNo() As String
        Dim db1 As New SqlDB.DbClass
        db1.DbLogin(SysPath & "\data\default\\MainDB.sdf", "DB_PASSWORD")
        Dim ds As DataSet = Nothing
        Dim sql As String = "select no from  prj_project"
        db1.SqlParameters.Clear()
        If db1.QueryInterfacePara(sql, ds, "查询数据库版本号出错") = False Then
            db1.Dispose()
            Return "0"
        End If
        Dim curNo As String = CStr(ds.Tables(0).Rows(0).Item(0))
        db1.Dispose()
        db1 = Nothing
        Return curNo
    End Function
    ''' <summary>
    ''' Performs the same read as GetLastNo, but on the shared g_Projectdb, which stays open
    ''' afterwards. SJProject calls it once before the loop and again on every pass to learn which
    ''' step comes next.
    ''' </summary>
    Private Function GetCurNo() As String
        Dim ds As DataSet = Nothing
        Dim sql As String = "select no from  prj_project"
        g_Projectdb.SqlParameters.Clear()
        If g_Projectdb.QueryInterfacePara(sql, ds, "查询数据库版本号出错") = False Then
            Return "0"
        End If
        Dim curNo As String = CStr(ds.Tables(0).Rows(0).Item(0))
        Return curNo
    End Function
End Class
