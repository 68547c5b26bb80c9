' Reads and writes the qdk and dek library tables, their item features (xmtz) and the custom rule
' templates shown in the rule grid, all through the shared g_db helper. Each query clears
' g_db.SqlParameters and then adds values in the same order as the ? marks, so one call's
' parameters must be complete before the next query starts. Table names are built by appending the
' tableKey1, tableKey and TableNameKey suffixes, so every method works on whichever table variant
' those fields select at call time. Features are copied through the chain GetSys_qdkid,
' GetSys_qdkReCord, GetXmtzna, Getcmtz_NextOrderid and GetSys_qd_xmtzReCord. The Add, Copy and
' Delete buttons change rule rows and then reload and refocus the grid.
Imports DevExpress.XtraGrid.Views.Grid
Imports SqlDB

Partial Public Class ZdytemplateFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills unit and key from the first pub_cpt_count_proper row whose pid equals CountId. If the
    ''' query fails or finds no row, both ByRef arguments keep the values the caller passed in.
    ''' </summary>
    Private Sub GetCountContent(CountId As Integer, ByRef unit As String, ByRef key As String)
        Dim Str As String
        Dim accDs As DataSet
        Str = "select unit,keyword from pub_cpt_count_proper" & tableKey & " where pid=?"
        accDs = New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CountId, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(Str, accDs, "查询计算项目规则出错！") = False Then Exit Sub
        If accDs.Tables(0).Rows.Count = 0 Then Exit Sub
        unit = accDs.Tables(0).Rows(0).Item("unit")
        key = accDs.Tables(0).Rows(0).Item("keyword")
        accDs.Dispose()
        accDs = Nothing
    End Sub


    ''' <summary>
    ''' Builds a new Table_Xmtz from the tableKey1 &amp; tableKey variant on every call. It clears
    ''' gcXmtz, returns with the grid empty when gvAccount has no focused row, and otherwise binds
    ''' the features whose Fx_no equals pubqdno.
    ''' </summary>
    Private Sub LoadSys_qd_xmtz2(pubqdno As String)
        '加载清单项目特征
        '判断当前选中节点
        Table_Xmtz = New TableXmtzClass(tableKey1 & tableKey, g_db)
        gcXmtz.DataSource = Nothing
        If gvAccount.GetFocusedDataRow Is Nothing Then Exit Sub
        Dim xmtzlist As List(Of XmtzClass)
        xmtzlist = Table_Xmtz.Where(Function(x) x.Fx_no = pubqdno).ToList
        If xmtzlist IsNot Nothing Then
            gcXmtz.DataSource = Table_Xmtz.Where(Function(x) x.Fx_no = pubqdno).ToList
        Else
            gcXmtz.DataSource = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the sys_qdk row for qdid in ds. It looks in the jmqdkCol cache first, and a hit
    ''' returns the cached DataSet without querying. Only a single-row result whose islock is 1 is
    ''' added to the cache, keyed by qdid. Any other result is returned uncached, and ds stays
    ''' Nothing if the query yields no DataSet.
    ''' </summary>
    Private Sub GetSys_qdkReCord(qdid As Integer, ByRef ds As DataSet)
        '********************************************************************
        '*输入参数: qdid 清单id; 
        '*输出参数:
        '*         ds
        '****************************************************************
        Dim Str As String

        ' With IsJz set, the shared TableNameKey becomes "_jz", so this query and any other query
        ' built from TableNameKey reads the _jz table. The last statement of the method clears it
        ' again.
        If IsJz Then TableNameKey = "_jz"
        If jmqdkCol.Contains(qdid) Then
            ds = jmqdkCol.Item(CStr(qdid))
            Exit Sub
        End If
        ds = Nothing
        Str = Nothing
        Str = "select * from sys_qdk" & TableNameKey & " where qd_id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdid, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(Str, ds, "")
        If ds Is Nothing Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 1 Then
            Dim tvalue As Integer
            tvalue = ds.Tables(0).Rows(0).Item("islock")
            If tvalue = 1 Then '已加密
                Dim Fx_no As String
                Dim Fx_na As String
                Fx_no = ds.Tables(0).Rows(0).Item("qd_no")
                Fx_na = ds.Tables(0).Rows(0).Item("qd_na")
                ds.Tables(0).Rows(0).Item("qd_no") = Fx_no
                ds.Tables(0).Rows(0).Item("qd_na") = Fx_na
                Call jmqdkCol.Add(ds, qdid)
            End If
        Else
            Exit Sub
        End If
        ' Restores TableNameKey to empty so that queries run later go back to the base tables.
        If IsJz Then TableNameKey = ""
    End Sub
    ''' <summary>
    ''' Follows the same pattern as GetSys_qdkReCord, but reads sys_dek by de_id. It uses the same
    ''' jmqdkCol cache, so a locked dek record is stored under its de_id next to the qdk records.
    ''' </summary>
    Private Sub GetSys_dekReCord(deid As Integer, ByRef ds As DataSet)
        '********************************************************************
        '*输出参数:
        '*         ds
        '****************************************************************
        Dim Str As String

        If jmqdkCol.Contains(deid) Then
            ds = jmqdkCol.Item(CStr(deid))
            Exit Sub
        End If
        ds = Nothing
        Str = Nothing
        Str = "select * from sys_dek" & TableNameKey & " where de_id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(deid, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(Str, ds, "")
        If ds Is Nothing Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 1 Then
            Dim tvalue As Integer
            tvalue = ds.Tables(0).Rows(0).Item("islock")
            If tvalue = 1 Then '已加密
                Dim Fx_no As String
                Dim Fx_na As String
                Fx_no = ds.Tables(0).Rows(0).Item("de_no")
                Fx_na = ds.Tables(0).Rows(0).Item("de_na")
                ds.Tables(0).Rows(0).Item("de_no") = Fx_no
                ds.Tables(0).Rows(0).Item("de_na") = Fx_na
                Call jmqdkCol.Add(ds, deid)
            End If
        Else
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Proposes the next free number that starts with pre. It loads every pub_qdk qd_no LIKE pre%
    ''' and passes them to GetsSuffix. When nothing matches, the result is pre &amp; "001". When the
    ''' query fails, the result is an empty string.
    ''' </summary>
    Private Function GetPub_qdkNextqdno(pre As String) As String
        Dim ds As DataSet
        Dim Str As String
        Dim strTemp() As String
        ds = Nothing
        Str = "select qd_no from pub_qdk" & tableKey1 & tableKey & " where qd_no like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pre & "%", Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(Str, ds, "查询公共清单库失败！") Then
            Dim Suffix As String, iRow As Integer
            strTemp = Nothing
            If Not (ds IsNot Nothing AndAlso ds.Tables IsNot Nothing) OrElse ds.Tables(0).Rows.Count = 0 Then
                Return pre & "001"
            Else
                strTemp = New String(ds.Tables(0).Rows.Count - 1) {}
                For iRow = 0 To ds.Tables(0).Rows.Count - 1
                    strTemp(iRow) = ds.Tables(0).Rows(iRow)(0)
                Next
                Suffix = GetsSuffix(pre, strTemp)
                Return pre & Suffix
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Chooses the candidate number and sets b to True when that number already exists in pub_qdk.
    ''' A 9-character pre is tested as pre &amp; "001", and any other length is tested as given. The
    ''' candidate is returned whether or not it exists. b is never set to False, so the caller has
    ''' to initialise it. A failed query returns an empty string.
    ''' </summary>
    Private Function GetPub_qdkNextqdno(pre As String, ByRef b As Boolean) As String
        Dim ds As DataSet
        Dim Str As String
        ds = Nothing
        Str = ""
        If pre.Length = 9 Then
            Str = "select qd_no from pub_qdk" & tableKey1 & tableKey & " where qd_no =?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pre & "001", Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(Str, ds, "查询公共清单库失败！") Then
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                    b = True
                End If
                Return pre & "001"
            End If
        Else
            Str = "select qd_no from pub_qdk" & tableKey1 & tableKey & " where qd_no =?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pre, Nothing, Nothing, Nothing)
            If g_db.QueryInterfacePara(Str, ds, "查询公共清单库失败！") Then
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                    b = True
                End If
                Return pre
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Always returns pre when the query runs, and sets b to True only if pub_dek already holds
    ''' that de_no. A failed query returns an empty string, and b is left untouched.
    ''' </summary>
    Private Function GetPub_dekNextqdno(pre As String, ByRef b As Boolean) As String
        Dim ds As DataSet
        Dim Str As String

        ds = Nothing
        Str = "select de_no from pub_dek" & tableKey1 & tableKey & " where de_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pre, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(Str, ds, "查询公共清单库失败！") Then
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                b = True
                Return pre
            Else
                Return pre
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Finds the highest three-digit numeric suffix after pre and adds one. Entries that are not
    ''' longer than pre, do not start with pre, or have a non-numeric suffix or one that is not
    ''' exactly 3 characters long are skipped. For example, with pre "A", the entries "A001",
    ''' "A005", "A12" and "Axyz" give Max 5, and the result is "006".
    ''' </summary>
    Private Function GetsSuffix(pre As String, Str() As String) As String
        '得到下一个编号
        Dim i As Integer = 0
        Dim VarInt As Integer = 0, Max As Integer = 0
        If Str Is Nothing Then
            Return "001"
        End If
        For i = 0 To Str.Length - 1
            If Str(i).Length <= pre.Length Then
                GoTo NextI
            End If
            If Str(i).Substring(0, pre.Length) = pre Then
                If IsNumeric(Str(i).Substring(pre.Length)) Then
                    If Str(i).Substring(pre.Length).Length <> 3 Then
                        GoTo NextI
                    End If
                    VarInt = CInt(Str(i).Substring(pre.Length))
                Else
                    GoTo NextI
                End If
                Max = Math.Max(VarInt, Max)
            End If
NextI:
        Next
        ' Pads the result to three digits: 7 gives "007" and 42 gives "042". From 100 upward the
        ' number is returned as it is, so after "A999" the result is "1000".
        Max = Max + 1
        If Max < 10 Then
            Return "00" & Max
        ElseIf Max < 100 Then
            Return "0" & Max
        Else
            Return Max
        End If
    End Function
    ''' <summary>
    ''' Copies into Sys_qd_xmtz2 one feature row for each feature name of the sys_qdk record behind
    ''' pubqdno. It returns without inserting when that record or its feature names cannot be found.
    ''' </summary>
    Private Sub AddSys_qd_xmtz2(pubqdno As String)
        '依据原始清单插入项目特征
        Dim Str As String
        Dim XmtzName() As String
        Dim pubqdkId As Integer
        Dim ds As DataSet, uds As DataSet
        Dim l_Fx_no As String
        Dim i As Integer
        Dim chrBuf() As Char
        Dim DhList As List(Of String)
        pubqdkId = GetSys_qdkid(pubqdno)
        ds = Nothing
        GetSys_qdkReCord(pubqdkId, ds)
        If ds Is Nothing Then
            Exit Sub
        End If
        '得到其他清单单元项目特征名称
        l_Fx_no = ds.Tables(0).Rows(0).Item("qd_no")
        GetXmtzna(l_Fx_no, XmtzName)
        If XmtzName Is Nothing Then
            Exit Sub
        End If
        Str = "insert into Sys_qd_xmtz2" & tableKey1 & tableKey & " values(?,?,?,?,?,?,?) "
        ' Getcmtz_NextOrderid is queried again inside the loop, after each insert, so the order
        ' ids run on from the stored maximum. For example, with a maximum of 3, two names get 4
        ' and 5.
        For i = 0 To XmtzName.Length - 1
            uds = Nothing
            Dim OrderId As Integer
            OrderId = Getcmtz_NextOrderid(pubqdno)
            GetSys_qd_xmtzReCord(pubqdno, XmtzName(i), uds)
            ' tz_nr holds the allowed values separated by "," or ";". Only a single value is
            ' stored as the feature content. For example, "red;blue" splits into 2 items and
            ' stores "", while "red" stores "red".
            ReDim chrBuf(1)
            chrBuf(0) = ","
            chrBuf(1) = ";"
            DhList = CStr(uds.Tables(0).Rows(0).Item("tz_nr")).Split(chrBuf).ToList
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pubqdno, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(uds.Tables(0).Rows(0).Item("tz_id"), Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(XmtzName(i), Nothing, Nothing, Nothing)
            If DhList.Count = 1 Then
                g_db.SqlParameters.Add(DhList(0), Nothing, Nothing, Nothing)
            Else
                g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
            End If
            g_db.SqlParameters.Add(OrderId, Nothing, Nothing, Nothing)
            ' The last two columns are inserted as 0. The parameter order must match the seven
            ' columns of Sys_qd_xmtz2.
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(0, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(Str, True, "插入公共项目特征出错！", CommandType.Text)
        Next

    End Sub

    ''' <summary>
    ''' Returns the pub_qdk qd_id for pubqdno. It returns 0 when the query fails or no row matches,
    ''' and callers pass that 0 on as an id.
    ''' </summary>
    Private Function GetSys_qdkid(pubqdno As String) As Integer
        Dim Str As String
        Dim ds As DataSet
        ds = Nothing
        Str = "select qd_id from pub_qdk" & tableKey1 & tableKey & " where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubqdno, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(Str, ds, "查询公共清单库出错！") = False Then

            Return 0
        End If
        If ds.Tables(0).Rows.Count = 0 Then Return 0
        Return ds.Tables(0).Rows(0).Item(0)
    End Function

    ''' <summary>
    ''' Collects the non-null tz_na values for qdno, ordered by tz_bm. The array grows by one slot
    ''' for each kept row. na stays Nothing when no names are found. Because DISTINCT applies to the
    ''' pair, a name listed under two tz_bm values appears twice.
    ''' </summary>
    Private Sub GetXmtzna(qdno As String, ByRef na() As String)
        Dim i As Integer
        Dim Str As String
        Dim Ds As DataSet
        na = Nothing
        Ds = Nothing
        Str = Nothing
        Str = "select  distinct tz_na,tz_bm from sys_qd_xmtz" & TableNameKey & " where fx_no=? order by tz_bm" '按照项目编码排序
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(Str, Ds, "")
        If Ds.Tables(0).Rows.Count = 0 Then Exit Sub
        For i = 0 To Ds.Tables(0).Rows.Count - 1
            If Convert.IsDBNull(Ds.Tables(0).Rows(i).Item("tz_na")) Then
                GoTo NextI
            End If
            If na Is Nothing Then
                ReDim na(0)
            Else
                ReDim Preserve na(na.Length)
            End If
            na(na.Length - 1) = Ds.Tables(0).Rows(i).Item("tz_na")
NextI:
        Next
    End Sub


    ''' <summary>
    ''' Returns one more than the largest orderid stored for fxno. It returns 1 when no row or only
    ''' NULL comes back, and 0 when the query fails.
    ''' </summary>
    Private Function Getcmtz_NextOrderid(fxno As String) As Integer
        Dim ds As DataSet, Str As String
        ds = Nothing
        Str = "select max(orderid) from Sys_qd_xmtz2" & tableKey1 & tableKey & " where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(Str, ds, "查询公共项目特征不成功！") = False Then Return 0
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return 1
        Else
            If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then Return 1
            Return CInt(ds.Tables(0).Rows(0).Item(0)) + 1
        End If
    End Function




    ''' <summary>
    ''' Resolves qdno to its pub_qdk id and then, through GetSys_qdkReCord, to the sys_qdk qd_no. It
    ''' returns the sys_qd_xmtz rows for that qd_no and the feature name tzna. If any step finds
    ''' nothing, ds stays Nothing.
    ''' </summary>
    Private Sub GetSys_qd_xmtzReCord(qdno As String, tzna As String, ByRef ds As DataSet)
        '********************************************************************
        '*输入参数: qdno 清单编号; tzna 特征名称
        '*输出参数:
        '*         ds
        '****************************************************************
        Dim Str As String
        Dim tds As DataSet
        Dim iqdkId As Integer
        Dim qdkds As DataSet
        Dim ls_qd_no As String
        ds = Nothing
        tds = Nothing
        Str = "select qd_id from pub_qdk" & tableKey1 & tableKey & " where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(Str, tds, "查询公共清单库出错！") = False Then
            Exit Sub
        End If
        If tds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        iqdkId = tds.Tables(0).Rows(0).Item(0)
        tds = Nothing
        qdkds = Nothing
        '先得到实例清单code
        Call GetSys_qdkReCord(iqdkId, qdkds)
        If qdkds Is Nothing OrElse qdkds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ls_qd_no = qdkds.Tables(0).Rows(0).Item("qd_no")
        Str = "select * from sys_qd_xmtz" & TableNameKey & " where fx_no=? and tz_na=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ls_qd_no, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(tzna, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(Str, ds, "")
    End Sub

    ''' <summary>
    ''' Returns True for every case under IsAz. Otherwise it returns False only when the component
    ''' class name is exactly "房间". An empty or missing class name counts as True.
    ''' </summary>
    Private Function IsNeedQDDE(id As Integer) As Boolean
        If IsAz Then Return True
        Dim ClassName As String = GetClassNameByPubid(id)
        If ClassName = "房间" Then '规则按照老方式配置
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Follows ins_cpt_item.pub_id to pub_cpt_item and then pid to pub_cpt_class to get the class
    ''' typename for an ins_cpt_item id. It returns "" when the query fails and Nothing when no row
    ''' matches.
    ''' </summary>
    Public Function GetClassNameByPubid(pub_id As Integer) As String
        Dim Str As String
        Dim Ds As DataSet
        Str = "select c.typename from ins_cpt_item a ,pub_cpt_item b ,pub_cpt_class c where a.pub_id=b.id and b.pid=c.id and a.id=?"
        Dim tejia As String
        tejia = Nothing
        Ds = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pub_id, Nothing, Nothing, Nothing)
        If g_db.QueryInterfacePara(Str, Ds, "查询构件类型出错！") = False Then
            Return ""
        End If
        If Ds.Tables(0).Rows.Count = 0 Then
            Ds.Dispose()
            Ds = Nothing
        Else
            tejia = Ds.Tables(0).Rows(0).Item(0)
        End If
        Return tejia
    End Function

    ''' <summary>
    ''' The tableKey parameter hides the form field of the same name, so the caller chooses the
    ''' table suffix. The result is max(id) + 1, or 1 for an empty table or a NULL maximum.
    ''' </summary>
    Public Function GetNextDetailid(tableKey As String) As Integer
        Dim Str As String
        Dim Ds As DataSet
        Str = "select max(id) from sys_zdy_template_detail" & tableKey & " "
        Ds = Nothing
        g_db.SqlParameters.Clear()

        g_db.QueryInterfacePara(Str, Ds, "查询构件实例计算项目失败！")
        If Ds Is Nothing OrElse Ds.Tables Is Nothing OrElse Ds.Tables(0).Rows.Count = 0 Then
            Return 1
        End If
        If Convert.IsDBNull(Ds.Tables(0).Rows(0).Item(0)) Then
            Ds.Dispose()
            Ds = Nothing
            Return 1
        End If

        GetNextDetailid = CInt(Ds.Tables(0).Rows(0).Item(0)) + 1
        Ds.Dispose()
        Ds = Nothing
    End Function

    ''' <summary>
    ''' Root-level tree nodes cannot own rules. Column 1 of the focused node gives the parent id
    ''' cx_id.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        If treeCxTypes.FocusedNode.Level = 0 Then Exit Sub

        Dim cx_id As Integer = treeCxTypes.FocusedNode.GetValue(1)
        Dim id As Integer = GetTableNextID("pub_calc_template" & tableKey & "")
        Dim count As Integer = (Table_ZdyRule.Where(Function(x) x.Pid = cx_id).Count())
        ' Names the rule from the number of rules under this node. For example, with 2 existing
        ' rules the new one is "规则3".
        Dim rulename As String = "规则" & (count + 1) & ""
        Table_ZdyRule.AddData(id, cx_id, rulename, id, tableKey)
        LoadCalcTemplateData()
        ' After the reload, GetRowHandle(count) turns visible index count into a handle, so with 2
        ' earlier rules the third visible row gets focus.
        Dim index As Integer = GridViewRule.GetRowHandle(count)
        GridViewRule.FocusedRowHandle = index
    End Sub

    ''' <summary>
    ''' Copies each selected rule together with its detail rows and their _add rows. New ids come
    ''' from one GetTableNextID call per table and are then counted up locally, so the three tables
    ''' must not receive other inserts while the copy runs.
    ''' </summary>
    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        Dim indexRows() As Integer = GridViewRule.GetSelectedRows()
        Dim idMapping As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim pubcalcID As Integer = GetTableNextID("pub_calc_template" & tableKey & "")
        Dim calcTempDetailID As Integer = GetTableNextID("sys_zdy_template_detail" & tableKey & "")
        Dim addTempDetailID As Integer = GetTableNextID("sys_zdy_template_detail_add" & tableKey & "")
        ' Walks the selection from the last row back to the first. pubcalcID advances for each
        ' rule even if its insert fails.
        For i As Integer = indexRows.Length - 1 To 0 Step -1
            Dim rule As ZdyRuleClass = GridViewRule.GetRow(indexRows(i))
            'Pid, Name, RuleValue
            Dim newName As String = GetCopyCaluRuleName(rule.Name)
            Dim sql As String = "insert into pub_calc_template" & tableKey & " values(?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pubcalcID, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(rule.Pid, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(newName, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(rule.RuleValue, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(pubcalcID, Nothing, Nothing, Nothing)
            If g_db.ExecSQLPara(sql, True, "", CommandType.Text) Then
                Dim listNew As List(Of ZdyRuleClass) = New List(Of ZdyRuleClass)
                If GridControlRule.DataSource IsNot Nothing Then
                    listNew = GridControlRule.DataSource
                End If
                ' Appends the copy to the list the grid is bound to, so it shows before
                ' LoadCalcTemplateData reloads the grid.
                listNew.Add(New ZdyRuleClass(pubcalcID, rule.Pid, newName, rule.RuleValue, pubcalcID))
                '复制老的计算项目
                sql = "select * from sys_zdy_template_detail" & tableKey & " where pid=" & rule.Id
                Dim TemDtDS As DataSet = New DataSet()
                g_db.QueryInterfacePara(sql, TemDtDS, "")
                If TemDtDS IsNot Nothing AndAlso TemDtDS.Tables.Count > 0 Then
                    ' idMapping keeps old detail id to new detail id for the whole click. A copied
                    ' child gets its parent re-pointed only if that parent was copied earlier in
                    ' the loop. For example, details 10 and 11 (whose parent is 10), starting at
                    ' id 50, become 50 and 51, with 51 pointing to parent 50.
                    For Each dr As DataRow In TemDtDS.Tables(0).Rows
                        Dim detailID As String = dr("id").ToString()
                        If Not idMapping.ContainsKey(detailID) Then
                            idMapping.Add(detailID, calcTempDetailID)
                        End If
                        Dim classid As String = dr("classid").ToString()
                        Dim parent_id As String = dr("parent_id").ToString()
                        Dim qd_no As String = dr("qd_no").ToString()
                        Dim qd_name As String = dr("qd_name").ToString()
                        Dim qd_dw As String = dr("qd_dw").ToString()
                        Dim countitem As String = dr("countitem").ToString()
                        Dim iproperty As String = dr("property").ToString()
                        Dim addstr As String = dr("addstr").ToString()
                        Dim calcrule As String = dr("calcrule").ToString()
                        Dim express As String = dr("express").ToString()
                        ' The twelve values follow the column order pid, classid, id, parent_id,
                        ' qd_no, qd_name, qd_dw, countitem, property, addstr, calcrule, express.
                        sql = "insert into sys_zdy_template_detail" & tableKey & " values(?,?,?,?,?,?,?,?,?,?,?,?)"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(pubcalcID, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(classid, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(calcTempDetailID, Nothing, Nothing, Nothing)
                        If parent_id <> "" AndAlso idMapping.ContainsKey(parent_id) Then
                            parent_id = idMapping(parent_id)
                        End If
                        g_db.SqlParameters.Add(parent_id, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(qd_no, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(qd_name, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(qd_dw, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(countitem, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(iproperty, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(addstr, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(calcrule, Nothing, Nothing, Nothing)
                        g_db.SqlParameters.Add(express, Nothing, Nothing, Nothing)
                        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                        Dim detailAddDS As DataSet = New DataSet()
                        sql = "select * from sys_zdy_template_detail_add" & tableKey & " where pid=" & detailID
                        g_db.SqlParameters.Clear()
                        g_db.QueryInterfacePara(sql, detailAddDS, "")
                        If detailAddDS IsNot Nothing AndAlso detailAddDS.Tables.Count > 0 Then
                            ' Each _add row is re-created under the new detail id with the next
                            ' addTempDetailID.
                            For Each dr1 As DataRow In detailAddDS.Tables(0).Rows
                                sql = "insert into sys_zdy_template_detail_add" & tableKey & " values(?,?,?,?)"
                                g_db.SqlParameters.Clear()
                                g_db.SqlParameters.Add(calcTempDetailID, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(addTempDetailID, Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(dr1("name").ToString(), Nothing, Nothing, Nothing)
                                g_db.SqlParameters.Add(dr1("value").ToString(), Nothing, Nothing, Nothing)
                                g_db.ExecSQLPara(sql, True, "", CommandType.Text)
                                addTempDetailID = addTempDetailID + 1
                            Next
                        End If
                        calcTempDetailID = calcTempDetailID + 1

                    Next
                End If
            End If
            pubcalcID = pubcalcID + 1
        Next
        ' Moves focus one row down from where it was before the copy.
        Dim index As Integer = GridViewRule.FocusedRowHandle
        index = index + 1
        GridViewRule.FocusedRowHandle = index
        LoadCalcTemplateData()
        GridViewRule.RefreshData()
    End Sub

    ''' <summary>
    ''' Builds a copy name in the form prefix-n. If the text after the last "-" (at a position
    ''' greater than 0) is an integer, that number is dropped. Otherwise "-" is appended. For
    ''' example, "R-3" gives the prefix "R-", and "R" or "-5" give "R-" and "-5-".
    ''' </summary>
    Private Function GetCopyCaluRuleName(originName As String) As String
        Dim index As Integer = originName.LastIndexOf("-")
        Dim newnamePre As String = String.Empty
        If index > 0 Then
            Dim tempStr As String = originName.Substring(index + 1, originName.Length - index - 1)
            Dim num As Integer = 0
            If Integer.TryParse(tempStr, num) Then
                newnamePre = originName.Substring(0, index + 1)
            Else
                newnamePre = originName & "-"
            End If
        Else
            newnamePre = originName & "-"
        End If

        If Not String.IsNullOrEmpty(newnamePre) Then
            Dim sql As String = "select * from pub_calc_template" & tableKey & ""
            Dim templateDS As DataSet = New DataSet()
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sql, templateDS, "")
            If templateDS IsNot Nothing AndAlso templateDS.Tables.Count > 0 Then
                Dim dt As DataTable = templateDS.Tables(0)
                ' Tries n from 1 to 100 against the names of all pub_calc_template rows, not just
                ' this node's, and returns the first one that is free. For example, with "R-1"
                ' taken, the result is "R-2".
                For i As Integer = 1 To 100
                    Dim newname As String = newnamePre & i.ToString()
                    Dim isContain As Boolean = dt.AsEnumerable().Any(Function(t) t.Field(Of String)("name").ToString().Equals(newname))
                    If Not isContain Then
                        Return newname
                    End If

                Next
            End If
        End If
        ' Used when all 100 candidates are taken or the query returns nothing. For example, the
        ' prefix "R-" gives "R--?".
        Return newnamePre & "-?"
    End Function

    ''' <summary>
    ''' index is captured before deleting so that focus can be restored afterwards. Rows are deleted
    ''' from the highest selected handle down.
    ''' </summary>
    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        Dim index As Integer = GridViewRule.GetFocusedDataSourceRowIndex()
        Dim rowIndexs() As Integer = GridViewRule.GetSelectedRows()
        For i As Integer = rowIndexs.Length - 1 To 0 Step -1
            Dim curRule As ZdyRuleClass = GridViewRule.GetRow(rowIndexs(i))
            Table_ZdyRule.deleteData(curRule, tableKey)
            ' Removes the Sys_qd_xmtz2 rows whose pid matches a qd_no of this rule's detail rows.
            Dim sql As String = "delete from sys_qd_xmtz2" & tableKey1 & tableKey & " where pid in (select qd_no from sys_zdy_template_detail" & tableKey & " where pid=" & curRule.Id & ")"
            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Next
        LoadCalcTemplateData()
        Dim allcount As Integer = Table_ZdyRule.Where(Function(x) x.Pid = treeCxTypes.FocusedNode.GetValue(1)).Count
        ' Moves focus up when the old position is now past the end. For example, with 5 rules and
        ' the last (index 4) deleted, 4 rules remain, so focus goes to 3.
        If index > allcount - 1 Then
            GridViewRule.FocusedRowHandle = index - 1
        Else
            GridViewRule.FocusedRowHandle = index
        End If

    End Sub

    ''' <summary>
    ''' Pressing Enter, when the form receives the key, shows a message box with the text "2".
    ''' </summary>
    Private Sub BillNavigateFrm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            MsgBox("2")
        End If
    End Sub

End Class
