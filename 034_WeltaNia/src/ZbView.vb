''' <summary>
''' Builds a table of indicators in a DevExpress TreeList from database query results, by one of two
''' paths. GetData loads the indicator bounds into the zbs array and loads the mappings and the item
''' list. It then adds each result row, scaled by its floor span, to the matching indicator, and
''' AddTreeListView shows zbs as flat rows. Initdata instead groups results by floor and indicator
''' into Uniondic, and AddTreeListView1 shows one parent row per indicator with a child row per
''' floor. Both renders divide totals by jzmj, mark values outside min to max with "异常", and clear
''' the shared lookup collections afterwards.
''' </summary>
Public Class ZbView

    Public Tree As New DevExpress.XtraTreeList.TreeList
    Public jzmj As Double
    ''' <summary>
    ''' Indicator records from GetZbminMax, keyed by indicator name; AddTreeListView1 reads bounds
    ''' from it, and every render clears it.
    ''' </summary>
    Private zbminMaxCol As New Collection '指标上下限集合
    ''' <summary>
    ''' Maps the key gjname,countitem to an indicator name; filled by Getzb and read only in
    ''' GetData.
    ''' </summary>
    Private countitemCol As New Collection '指标集合
    ''' <summary>
    ''' countitem records from GetCountitem keyed by id, used by GetData to turn a result row's pid
    ''' into an item.
    ''' </summary>
    Private procountitemcol As New Collection '项目清单集合
    ''' <summary>
    ''' Per-floor indicator totals keyed floor-name, built by UnionResult during Initdata and read
    ''' by AddTreeListView1.
    ''' </summary>
    Private Uniondic As Dictionary(Of String, rezultValue) = Nothing
    ''' <summary>
    ''' Distinct floorfrom values in first-seen order, set by GetRezult; it fixes the order of child
    ''' rows in AddTreeListView1.
    ''' </summary>
    Private floorNumCol As Collection = Nothing
    ''' <summary>
    ''' One entry per indicator from GetZbminMax; GetData accumulates into it, AddTreeListView reads
    ''' it, and the renders do not clear it.
    ''' </summary>
    Private zbs() As zbminmaxValue
    ''' <summary>
    ''' Per-floor divisors keyed by floor text; AddTreeListView1 reads it with no Nothing check, so
    ''' it must be assigned before that call, and floors absent from it use 1.
    ''' </summary>
    Public floorjzmj As Collection

    ''' <summary>
    ''' One row of pub_cpt_item_detail: ca is the text matched against indicator mappings and dw is
    ''' copied onto the indicator it feeds.
    ''' </summary>
    Public Structure countitem
        Dim id As Integer
        Dim pid As Integer
        Dim ca As String
        Dim dw As String
    End Structure
    ''' <summary>
    ''' Stores the target tree and the divisor jzmj used for the per-jzmj figure of both renders.
    ''' </summary>
    Public Sub init(g_db As SqlDB.DbClass, db As SqlDB.DbClass, ByVal tree As DevExpress.XtraTreeList.TreeList, ByVal jzmj As Double)
        Me.Tree = tree
        Me.jzmj = jzmj
    End Sub
    ''' <summary>
    ''' Fills zbs for AddTreeListView; it returns early without error if the mappings or bounds
    ''' cannot be loaded or the result query gives no rows.
    ''' </summary>
    Public Sub GetData()
        '先获取指标集合
        If Not Getzb() Then
            Exit Sub
        End If
        If Not GetZbminMax() Then
            Exit Sub
        End If
        Call GetCountitem()

        '找到对应①层建筑面积  查询计算结果  统计每层汇总
        Dim sql As String = "select a.pid,a.cptclass,a.fno,a.fid,a.floorfrom,a.floorto,result from ins_compute_zdy_result a  order by a.fno,a.fid ,a.floorfrom "
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算结果出错") Then
            Exit Sub
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim zbval As zbminmaxValue '指标数据
        Dim index As Integer
        Dim in_item As countitem
        ' The first row seeds the current group, so the first loop pass never clears itemCol.
        Dim fno As Integer = ds.Tables(0).Rows(0)("fno")
        Dim fid As Integer = ds.Tables(0).Rows(0)("fid")
        Dim floorfrom As Integer = ds.Tables(0).Rows(0)("floorfrom")
        Dim itemCol As New Collection
        Dim zbname As String
        ' The local jzmj here is an Integer floor count and hides the field of the same name.
        Dim cptclass As String, result As Double, jzmj As Integer, floorfrom0 As Integer, floorto As Integer
        For i = 0 To ds.Tables(0).Rows.Count - 1
            cptclass = ds.Tables(0).Rows(i)("cptclass") '匹配到清单汇总类型
            floorfrom0 = ds.Tables(0).Rows(i)("floorfrom")
            floorto = ds.Tables(0).Rows(i)("floorto")
            ' The result is multiplied by the floors the row spans: floors 3 to 7 give 7 - 3 + 1 =
            ' 5, and equal ends give 1. When either end is -100, the span uses floorto and the
            ' value GetMinLay returns for m_doc instead of floorfrom0.
            If floorfrom0 <> floorto Then
                If floorfrom0 = -100 Or floorto = -100 Then
                    jzmj = Math.Abs(floorto - RevitLib.RevitFloorClass.GetMinLay(m_doc) + 2)
                Else
                    jzmj = Math.Abs(floorto - floorfrom0 + 1)
                End If
            Else
                jzmj = 1
            End If

            result = ds.Tables(0).Rows(i)("result") * jzmj
            ' A change in fno, fid or floorfrom starts a new group and clears itemCol, so each ca
            ' is counted once per group.
            If ds.Tables(0).Rows(i)("fno") = fno And fid = ds.Tables(0).Rows(i)("fid") And floorfrom = ds.Tables(0).Rows(i)("floorfrom") Then
            Else
                itemCol.Clear()
                fno = ds.Tables(0).Rows(i)("fno")
                fid = ds.Tables(0).Rows(i)("fid")
                floorfrom = ds.Tables(0).Rows(i)("floorfrom")
            End If
            ' Column 0 is pid, looked up as the id of a countitem; rows with no matching item are
            ' skipped.
            If procountitemcol.Contains(CStr(ds.Tables(0).Rows(i)(0))) Then
                in_item = CType(procountitemcol.Item(CStr(ds.Tables(0).Rows(i)(0))), ZbView.countitem)
                '清单项目有对应指标
            Else
                '没有对应指标跳过
                Continue For
            End If
            ' itemCol is keyed by ca alone and is filled before the indicator lookup. A second row
            ' with the same ca in a group is ignored even if its cptclass differs or the first row
            ' matched no indicator.
            If itemCol.Contains(in_item.ca) Then
                '如果有清单项目 说明已经有指标被合计
                Continue For
            End If
            itemCol.Add(in_item.ca, in_item.ca)

            ' The key has Getzb's gjname,countitem form, so cptclass is matched against gjname.
            If countitemCol.Contains(cptclass & "," & in_item.ca) Then
                zbname = countitemCol.Item(cptclass & "," & in_item.ca)
                ' The structure is copied out, changed and written back because zbs holds value
                ' types; dw is overwritten by each contributing item, so the last one wins.
                index = Array.FindIndex(zbs, Function(z) z.name = zbname)
                zbval = zbs(index)
                zbval.results += result '将数量加入
                zbval.dw = in_item.dw
                zbs(index) = zbval
            Else '指标集合如果没有 继续
                Continue For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Shows one flat row per indicator with a nonzero total; sbh counts only shown rows, so the
    ''' numbers stay consecutive.
    ''' </summary>
    Public Sub AddTreeListView()
        Tree.Nodes.Clear()
        Dim listitem As System.Windows.Forms.TreeListViewItem

        Dim sbh As Integer = 0
        If zbs Is Nothing OrElse zbs.Length = 0 Then
            Tree.EndUpdate()
            zbminMaxCol.Clear()
            countitemCol.Clear()
            procountitemcol.Clear()
            Exit Sub
        End If
        Dim zbval As zbminmaxValue
        Dim list As New Collection
        For i = 0 To zbs.Length - 1
            zbval = zbs(i)
            If zbval.results = 0 Then
                Continue For
            End If
            ' zbpm is the total divided by the field jzmj, e.g. results 500 with jzmj 250 gives 2;
            ' it is set only on this local copy.
            zbval.zbpm = zbval.results / jzmj
            sbh += 1
            listitem = New System.Windows.Forms.TreeListViewItem(CStr(sbh))
            listitem.SubItems.Add(zbval.name)
            listitem.SubItems.Add(zbval.dw)
            listitem.SubItems.Add(ReportCommonLib.PubJssClass.CTDbl(zbval.results))
            listitem.SubItems.Add(ReportCommonLib.PubJssClass.CTDbl(zbval.zbpm))
            ' A blank min or max leaves the range column empty and skips the check; otherwise the
            ' string bounds are converted for comparison, so with min 10 and max 20 a zbpm of 25
            ' adds "异常".
            If zbval.min = "" OrElse zbval.max = "" Then
                listitem.SubItems.Add("")
            Else
                listitem.SubItems.Add(zbval.min & "-" & zbval.max)
                If zbval.zbpm <= zbval.max And zbval.zbpm >= zbval.min Then
                Else
                    listitem.SubItems.Add("异常")
                End If
            End If
            list.Add(listitem)
        Next
        ' The lookups are cleared after loading; GetData reloads them, while zbs keeps its totals.
        ReportCommonLib.ViewClass.LoadTreelist(list, Tree)
        zbminMaxCol.Clear()
        countitemCol.Clear()
        procountitemcol.Clear()

    End Sub

    ''' <summary>
    ''' Fills countitemCol with indicator names keyed gjname,countitem; each pair must be unique
    ''' because Collection.Add rejects a repeated key. Returns False on a query error or no rows.
    ''' </summary>
    Private Function Getzb() As Boolean
        Dim sql As String
        Dim ds As DataSet = Nothing
        countitemCol.Clear()

        sql = "select b.name," &
       " a.countitem,a.gjname" &
       " from pub_zb_countitem a, " &
       " pub_zb_name b,pub_zb_pro_type c where a.zb_pid=b.id and a.pid=c.pid"
        db.SqlParameters.Clear()

        If Not db.QueryInterfacePara(sql, ds, "查询指标项目出错") Then
            Return False
        ElseIf ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            For i = 0 To ds.Tables(0).Rows.Count - 1
                countitemCol.Add(ds.Tables(0).Rows(i)(0), CStr(ds.Tables(0).Rows(i)(2)) & "," & CStr(ds.Tables(0).Rows(i)(1)))
            Next
            ds.Dispose()
            ds = Nothing
            Return True
        End If
    End Function

    '指标上下限
    Public Structure zbminmaxValue
        Dim id As Integer
        Dim name As String
        ''' <summary>
        ''' min and max stay strings so that an empty value means no bound; the renders convert them
        ''' only when both are nonempty.
        ''' </summary>
        Dim min As String
        Dim max As String
        Dim dw As String
        ''' <summary>
        ''' results accumulates the indicator total; zbpm is only filled on the copy made while
        ''' rendering.
        ''' </summary>
        Dim results As Double
        Dim zbpm As Double
    End Structure

    ''' <summary>
    ''' Recreates zbs sized to the row count with zero totals and fills zbminMaxCol keyed by name,
    ''' so names must be distinct. It runs first in both GetData and Initdata, so each load starts
    ''' from zero.
    ''' </summary>
    Private Function GetZbminMax() As Boolean
        Dim sql As String
        zbminMaxCol.Clear()
        sql = "select a.id,a.name,a.min_value,a.max_value from pub_zb_name a  ,pub_zb_pro_type b where  b.pid=a.pid"
        Dim ds As DataSet = Nothing
        db.SqlParameters.Clear()

        If Not db.QueryInterfacePara(sql, ds, "查询指标项目出错") Then
            Return False
        ElseIf ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            ReDim zbs(ds.Tables(0).Rows.Count - 1)
            Dim zbval As zbminmaxValue
            For i = 0 To ds.Tables(0).Rows.Count - 1
                zbval = New zbminmaxValue
                zbval.id = ds.Tables(0).Rows(i)(0)
                zbval.name = ds.Tables(0).Rows(i)(1)
                zbval.min = ds.Tables(0).Rows(i)(2)
                zbval.max = ds.Tables(0).Rows(i)(3)
                zbval.results = 0.0
                zbs(i) = zbval
                zbminMaxCol.Add(zbval, zbval.name)
            Next
            ds.Dispose()
            ds = Nothing
            Return True
        End If
    End Function

    ''' <summary>
    ''' Order matters: first the bounds, then the raw results and floor list, then the indicator
    ''' item tree for pid 1, and then UnionResult joins them into Uniondic. A failed bounds query
    ''' leaves Uniondic as it was.
    ''' </summary>
    Public Sub Initdata()
        '先获取指标集合
        If Not GetZbminMax() Then
            Exit Sub
        End If
        Dim resultCol As Collection = Nothing
        GetRezult(resultCol, floorNumCol)
        Dim itemcount1_Dic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String))) = Nothing
        GetZBItemCount(1, itemcount1_Dic)
        UnionResult(itemcount1_Dic, resultCol, floorNumCol, Uniondic)
    End Sub

    ''' <summary>
    ''' Parent rows whose indicator is unknown, or whose floors sum to zero, are dropped and their
    ''' sbh number is taken back, keeping the numbering consecutive.
    ''' </summary>
    Public Sub AddTreeListView1() '把所有计算结果写入分区记录
        Dim zbresult As Dictionary(Of String, rezultValue) = Uniondic
        ' This is the same object as zbminMaxCol, so after any earlier render it is empty and
        ' every parent is skipped until Initdata runs again.
        Dim minMaxCol As Collection = zbminMaxCol '指标上下限
        Me.Tree.Nodes.Clear()
        Dim listitem As System.Windows.Forms.TreeListViewItem

        '按照CPT_BH  类名称分组 之后给 指标附加数量
        If zbresult Is Nothing OrElse zbresult.Count = 0 Then
            Me.Tree.EndUpdate()
            zbminMaxCol.Clear()
            countitemCol.Clear()
            procountitemcol.Clear()
            Exit Sub
        End If
        Dim list As New Collection
        Dim sbh As Integer = 0
        Dim FloorNums As Collection = New Collection

        For i = 0 To zbresult.Keys.Count - 1
            Dim key As String = zbresult.Keys(i)
            ' Keys are floor-name, and key1 is everything after the first "-" past the floor's first
            ' character, so a basement floor's minus stays with the floor. Each indicator name gets
            ' one parent row, whatever the floor.
            Dim key1 As String = key.Substring(key.IndexOf("-", 1) + 1)
            ' Keys for the same name on other floors share key1, so only the first builds the row;
            ' the inner loop then gathers all floors.
            If FloorNums.Contains(key1) Then
                Continue For
            End If
            FloorNums.Add(key1, key1)
            sbh += 1
            listitem = New System.Windows.Forms.TreeListViewItem(CStr(sbh))
            listitem.Text = sbh
            Dim zbmaxminval As zbminmaxValue = New zbminmaxValue
            If Not minMaxCol Is Nothing Then
                If minMaxCol.Contains(key1) Then
                    zbmaxminval = minMaxCol(key1)
                End If
            End If
            If minMaxCol Is Nothing OrElse Not minMaxCol.Contains(key1) Then '如果没有参与汇总的指标项目 指标编号一样
                sbh -= 1
                Continue For
            End If
            Dim results As Double = 0.0 '某层相同编号的结果之和
            Dim sl As Integer = 0
            ' Child rows follow floorNumCol order and are numbered sbh.sl, e.g. 3.1, 3.2; a floor
            ' with no entry or a zero value gets no child.
            For Each floor In floorNumCol
                Dim ee5 As String = floor & "-" & key1
                If Not zbresult.ContainsKey(ee5) Then
                    Continue For
                End If
                Dim value1 As Double = zbresult.Item(ee5).result
                ' dw is taken before the zero check, so the parent's dw comes from the last floor
                ' with an entry, even one whose value is zero.
                zbmaxminval.dw = zbresult.Item(ee5).dw
                If value1 = 0 Then
                    Continue For
                End If
                results += value1
                sl += 1
                Dim sbh1 As String = sbh & "." & sl
                Dim listitem1 As System.Windows.Forms.TreeListViewItem = New System.Windows.Forms.TreeListViewItem(sbh1)
                listitem.Items.Add(listitem1)
                listitem1.SubItems.Add(floor)
                listitem1.SubItems.Add(zbmaxminval.dw)
                ' The child divides by its own floor's floorjzmj entry, or by 1, while the parent
                ' total below is divided by the field jzmj.
                Dim jzmj As Double = 1
                If floorjzmj.Contains(floor.ToString) Then
                    jzmj = floorjzmj(floor.ToString)
                End If
                listitem1.SubItems.Add(ReportCommonLib.PubJssClass.CTDbl(value1))
                listitem1.SubItems.Add(ReportCommonLib.PubJssClass.CTDbl(value1 / jzmj))
            Next
            If results = 0.0 Then
                sbh -= 1
                Continue For
            End If
            zbmaxminval.results = results
            listitem.SubItems.Add(zbmaxminval.name)
            listitem.SubItems.Add(zbmaxminval.dw)
            listitem.SubItems.Add(ReportCommonLib.PubJssClass.CTDbl(results))
            zbmaxminval.zbpm = zbmaxminval.results / Me.jzmj
            listitem.SubItems.Add(ReportCommonLib.PubJssClass.CTDbl(zbmaxminval.zbpm))
            If zbmaxminval.min = "" OrElse zbmaxminval.max = "" Then
                listitem.SubItems.Add("")
            Else
                listitem.SubItems.Add(zbmaxminval.min & "-" & zbmaxminval.max)
                If zbmaxminval.zbpm <= zbmaxminval.max And zbmaxminval.zbpm >= zbmaxminval.min Then
                Else
                    listitem.SubItems.Add("异常")
                End If
            End If
            list.Add(listitem)
        Next
        ReportCommonLib.ViewClass.LoadTreelist(list, Tree)
        zbminMaxCol.Clear()
        countitemCol.Clear()
        procountitemcol.Clear()

    End Sub
    ''' <summary>
    ''' Loads pub_cpt_item_detail into procountitemcol keyed by id; a failed or empty query leaves
    ''' it empty, and GetData then skips every result row.
    ''' </summary>
    Private Sub GetCountitem() '获取项目清单
        Dim sql As String = "select b.id,b.pid,b.countitem ,b.qd_dw from pub_cpt_item_detail b order by b.pid"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "构件实例清单项目表") Then
            Exit Sub
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        Dim item As countitem
        For i = 0 To ds.Tables(0).Rows.Count - 1
            item = New countitem
            item.id = ds.Tables(0).Rows(i)(0)
            item.pid = ds.Tables(0).Rows(i)(1)
            item.ca = ds.Tables(0).Rows(i)(2)
            item.dw = ds.Tables(0).Rows(i)(3)
            procountitemcol.Add(item, item.id)
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' A summed result with its dw, the value type stored in resultCol and Uniondic.
    ''' </summary>
    Public Structure rezultValue
        Dim result As Double
        Dim dw As String
    End Structure
    ''' <summary>
    ''' For each floor and indicator name, sums the resultCol entries keyed floor-gjname-countitem
    ''' over all of the indicator's pairs. E.g. floor 2 with gjname G and items X, Y adds 2-G-X and
    ''' 2-G-Y. The sum goes under floor-name even when nothing matched, as 0, which AddTreeListView1
    ''' skips.
    ''' </summary>
    Private Sub UnionResult(ByVal itemdic As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String))), ByVal resultCol As Collection,
                            floorNumCol As Collection, ByRef unionDic As Dictionary(Of String, rezultValue))
        unionDic = New Dictionary(Of String, rezultValue)
        For Each floor In floorNumCol '楼层循环 
            For index = 0 To itemdic.Keys.Count - 1 '指标编号循环
                ' Reset for each floor and indicator so sums do not carry over; dw ends as that of
                ' the last matched entry.
                Dim resultvalue As rezultValue = Nothing
                Dim name2 As String = itemdic.Keys(index)
                If Not itemdic.ContainsKey(name2) Then
                    Continue For
                Else
                    Dim itemdic_1 As Dictionary(Of String, Dictionary(Of String, String)) = itemdic.Item(name2)
                    For index1 = 0 To itemdic_1.Keys.Count - 1
                        Dim gj As String = itemdic_1.Keys(index1)
                        If Not itemdic_1.ContainsKey(gj) Then
                            Continue For
                        Else
                            Dim itemdic_2 As Dictionary(Of String, String) = itemdic_1.Item(gj)
                            For index11 = 0 To itemdic_2.Keys.Count - 1
                                Dim cptName As String = itemdic_2.Keys(index11)
                                Dim key As String = floor & "-" & gj & "-" & cptName
                                If resultCol.Contains(key) Then
                                    resultvalue.result += CType(resultCol.Item(key), rezultValue).result
                                    resultvalue.dw = CType(resultCol.Item(key), rezultValue).dw
                                End If
                            Next
                        End If
                    Next
                    unionDic.Add(floor & "-" & name2, resultvalue)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sums result per floorfrom-typename-countitem key and records each new floorfrom once,
    ''' keeping dw from the first row of each key. Both outputs are created before the query check,
    ''' so a failed query gives empty collections, not Nothing.
    ''' </summary>
    Private Sub GetRezult(ByRef resultCol As Collection, ByRef floorCol As Collection)
        Dim sql As String = " select c.typename,b.countitem ,a.result,a.floorfrom,b.qd_dw " &
         " from ins_compute_zdy_result a ,sys_cpt_zdy_detail b,pub_cpt_class c where a.pid=b.id and c.id=b.pid"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "") Then ds = Nothing
        resultCol = New Collection
        floorCol = New Collection
        If ds Is Nothing Then Exit Sub
        Dim typename As String
        Dim cptCategory As String
        Dim value As Double
        Dim floorfrom As String
        Dim dw As String
        For i = 0 To ds.Tables(0).Rows.Count - 1
            typename = ds.Tables(0).Rows(i)("typename")
            cptCategory = ds.Tables(0).Rows(i)("countitem")
            value = ds.Tables(0).Rows(i)("result")
            floorfrom = ds.Tables(0).Rows(i)("floorfrom")
            dw = ds.Tables(0).Rows(i)("qd_dw")
            Dim key As String = floorfrom & "-" & typename & "-" & cptCategory
            If Not floorCol.Contains(floorfrom) Then
                floorCol.Add(floorfrom, floorfrom)
            End If
            ' rezultValue is a structure, so the updated copy replaces the stored one by removing
            ' it and adding it again under the same key.
            If resultCol.Contains(key) Then
                Dim rezultV As rezultValue = resultCol.Item(key)
                rezultV.result += value
                resultCol.Remove(key)
                resultCol.Add(rezultV, key)
            Else '如果集合中没有则增加
                Dim newValue As rezultValue
                newValue.dw = dw
                newValue.result = value
                resultCol.Add(newValue, key)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds name to gjname to a set of countitem for the given pid; the inner dictionary maps
    ''' each countitem to itself, and a repeated countitem under the same name and gjname makes
    ''' Dictionary.Add throw.
    ''' </summary>
    Private Sub GetZBItemCount(ByVal pid As Integer, ByRef Col As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))) '把所有指标编号 加到结合中
        Dim sql As String = "select b.name,a.countitem,a.gjname" &
           " from pub_zb_countitem a,pub_zb_name b where a.pid=? and a.zb_Pid=b.id and b.pid=a.pid"
        Dim ds As DataSet = Nothing
        db.SqlParameters.Clear()
        db.SqlParameters.Add(pid)
        If Not db.QueryInterfacePara(sql, ds, "") Then ds = Nothing
        Col = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, String)))
        If ds Is Nothing Then Exit Sub
        For i = 0 To ds.Tables(0).Rows.Count - 1
            Dim zbname As String = ds.Tables(0).Rows(i)("name")
            Dim cnt As String = ds.Tables(0).Rows(i)("countitem")
            Dim gjname As String = ds.Tables(0).Rows(i)("gjname")
            If Col.ContainsKey(zbname) Then
                Dim col1 As Dictionary(Of String, Dictionary(Of String, String)) = Col.Item(zbname)
                If col1.ContainsKey(gjname) Then
                    Dim col2 As Dictionary(Of String, String) = col1.Item(gjname)
                    col2.Add(cnt, cnt)
                Else
                    Dim col2 As Dictionary(Of String, String) = New Dictionary(Of String, String)
                    col2.Add(cnt, cnt)
                    col1.Add(gjname, col2)
                End If
            Else
                Dim col1 As Dictionary(Of String, Dictionary(Of String, String)) = New Dictionary(Of String, Dictionary(Of String, String))
                Col.Add(zbname, col1)
                Dim col2 As Dictionary(Of String, String) = New Dictionary(Of String, String)
                col1.Add(gjname, col2)
                col2.Add(cnt, cnt)
            End If
        Next
    End Sub
End Class
