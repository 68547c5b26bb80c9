''' <summary>
''' Computes quantity indicators for a project and lists them in a TreeListView. GetData loads the
''' indicator definitions with their min/max range, a lookup from component class and item name to
''' indicator name, and item details keyed by id. It then sums computation results into one
''' accumulator per indicator. AddTreeListView turns each non-zero total into a row carrying the
''' total divided by jzmj and a range check, then clears the lookups. Calls run in the order init,
''' GetData, AddTreeListView, and GetData must run again before another AddTreeListView, because the
''' lookups are cleared.
''' </summary>
Public Class ZbView
    ''' <summary>
    ''' Accumulator for one indicator. min and max stay as text and are converted only for the range
    ''' check.
    ''' </summary>
    Structure zbminmaxValue '指标结构体
        Dim id As Integer '指标的ID
        Dim name As String '指标名
        Dim min As String '最小值
        Dim max As String '最大值
        Dim dw As String
        Dim results As Double '结果值
        Dim zbpm As Double
    End Structure
    ''' <summary>
    ''' One item detail row: id is the lookup key, a is the item name used for matching, and dw is
    ''' its unit.
    ''' </summary>
    Structure countitem '清单子目

        Dim id As Integer
        Dim pid As Integer '编码
        Dim a As String '子目的名称
        Dim dw As String
    End Structure

    Public Tree As New TreeListView
    Public jzmj As Double

    ''' <summary>
    ''' Indicator name to its index in zbs.
    ''' </summary>
    Private zbminMaxCol As Collection = New Collection
    ''' <summary>
    ''' Key "component class,item name" to indicator name.
    ''' </summary>
    Private countitemCol As Collection = New Collection


    ''' <summary>
    ''' Keyed by the item id as text.
    ''' </summary>
    Private procountitemcol As New Collection '所有构件信息  
    ''' <summary>
    ''' One accumulator per indicator, rebuilt by GetZbminMax on every GetData.
    ''' </summary>
    Private zbs() As zbminmaxValue
    Public Sub init(ByVal g_db As SqlDB.DbClass, ByVal db As SqlDB.DbClass, ByVal tree As TreeListView, ByVal jzmj As Double)
        Me.Tree = tree
        Me.jzmj = jzmj
    End Sub


    Public Sub GetData()

        If Not Getzb() Then Return '包含指标名称
        If Not GetZbminMax() Then Return '获取指标最大值和最小值
        GetCountitem() '清单名称和编码

        Dim proname As String
        Dim paperid As Integer
        Dim floorfrom As Integer
        Dim floorto As Integer
        Dim groupFloor As Integer
        Dim ds As DataSet
        Dim sql As String
        Dim ryitem As countitem
        ' Ordering by fno, fid and floorfrom keeps the rows of one group adjacent, and the group
        ' tracking below depends on that.
        Const presql As String = "select a.pid,a.cptclass,a.fno,a.fid,a.floorfrom,a.floorto,result " & _
            " from ins_compute_result a  order by a.fno,a.fid ,a.floorfrom "
        sql = presql
        Dim num As Integer
        ds = Nothing
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sql, ds, "查询计算结果出错") Then
            Exit Sub
        End If
        Dim zbvalue As zbminmaxValue
        Dim zbnameindex As Integer
        Dim zbname As String
        Dim zbflQD As Double
        If ds Is Nothing Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        ' The group key starts with the first row's values.
        paperid = ds.Tables(0).Rows(0).Item("fno")
        Dim cptid As Integer
        cptid = ds.Tables(0).Rows(0).Item("fid")
        groupFloor = ds.Tables(0).Rows(0).Item("floorfrom")

        Dim ryitemList As New Collection
        For j = 0 To ds.Tables(0).Rows.Count - 1

            proname = ds.Tables(0).Rows(j).Item("cptclass")
            floorfrom = CInt(ds.Tables(0).Rows(j).Item("floorfrom"))
            floorto = CInt(ds.Tables(0).Rows(j).Item("floorto"))
            ' Floor multiplier. A range counts each floor, so floorfrom 3 to floorto 5 gives 3.
            ' When either end is -100, the count runs from GetMinLay instead, as |floorto -
            ' GetMinLay + 2|. A single floor counts 1.
            If floorfrom <> floorto Then
                If floorfrom = -100 Or floorto = -100 Then
                    num = Math.Abs(floorto - Func.PaperClass.GetMinLay + 2)
                Else
                    num = Math.Abs(floorto - floorfrom + 1)
                End If
            Else
                num = 1
            End If
            zbflQD = ds.Tables(0).Rows(j).Item("result") * num

            ' A change in fno, fid or floorfrom starts a new group and forgets the item names seen
            ' so far.
            If ds.Tables(0).Rows(j).Item("fno") = paperid And cptid = ds.Tables(0).Rows(j).Item("fid") And groupFloor = ds.Tables(0).Rows(j).Item("floorfrom") Then
            Else
                ryitemList.Clear()
                paperid = ds.Tables(0).Rows(j).Item("fno")
                cptid = ds.Tables(0).Rows(j).Item("fid")
                groupFloor = ds.Tables(0).Rows(j).Item("floorfrom")
            End If
            If Me.procountitemcol.Contains(ds.Tables(0).Rows(j).Item(0)) Then '判断pro下是不是有构件
                ryitem = Me.procountitemcol(CStr(ds.Tables(0).Rows(j).Item(0)))  '编码ID把构件信息就出来
                ' Within a group, each item name is counted once. Later rows with the same name
                ' are skipped, so only the first row's quantity counts.
                If ryitemList.Contains(ryitem.a) Then Continue For '是否已经在累加
                ryitemList.Add(ryitem.a, ryitem.a)

                ' Only class and item combinations loaded by Getzb add to an indicator.
                If Me.countitemCol.Contains(proname & "," & ryitem.a) Then '检测是不是当前使用指标项目中包含构件名称
                    zbname = Me.countitemCol(proname & "," & ryitem.a)  '指标项目下的构件名
                    zbnameindex = Me.zbminMaxCol(zbname) '指标名是几？
                    ' zbminmaxValue is a structure, so the element is copied, updated and written
                    ' back. Changing the copy alone would leave zbs unchanged.
                    zbvalue = zbs(zbnameindex)
                    zbvalue.results += zbflQD '工程量累加
                    ' The unit is overwritten on each match, so the last matching item's unit is
                    ' the one shown.
                    zbvalue.dw = ryitem.dw
                    zbs(zbnameindex) = zbvalue
                End If

            End If
        Next
    End Sub

    Public Sub AddTreeListView()
        Tree.Items.Clear()

        Tree.BeginUpdate()
        Dim b As Integer = 0
        ' With no accumulators the tree stays empty, and the lookups are cleared just as on the
        ' normal path.
        If zbs Is Nothing OrElse zbs.Length = 0 Then
            Tree.EndUpdate()
            zbminMaxCol.Clear()
            countitemCol.Clear()
            procountitemcol.Clear()
            Return
        End If
        For i As Integer = 0 To zbs.Length - 1
            Dim zbvalue As zbminmaxValue = zbs(i)
            ' Indicators with no quantity are left out, and b numbers only the listed rows, so
            ' serial numbers stay consecutive.
            If zbvalue.results = 0 Then Continue For
            ' If jzmj is zero, Double division gives infinity for a non-zero total instead of
            ' raising an error.
            zbvalue.zbpm = zbvalue.results / jzmj
            b = b + 1
            ' The item text is subitem 0, so the subitems added next fill columns 1 to 6 in the
            ' report's order.
            Dim item As New TreeListViewItem(b)
            item.SubItems.Add(zbvalue.name)
            item.SubItems.Add(zbvalue.dw)
            item.SubItems.Add(PubJssClass.CTDbl(zbvalue.results))
            item.SubItems.Add(PubJssClass.CTDbl(zbvalue.zbpm))
            ' No range is shown when either bound is empty. Otherwise the check is inclusive: for
            ' example, range 0.5-1.2 with a value of 1.5 adds 异常 in column 6.
            If zbvalue.min = "" OrElse zbvalue.max = "" Then
                item.SubItems.Add("")
            Else
                item.SubItems.Add(zbvalue.min & "-" & zbvalue.max)
                If zbvalue.zbpm <= CDbl(zbvalue.max) And zbvalue.zbpm >= CDbl(zbvalue.min) Then
                Else
                    item.SubItems.Add("异常")
                End If
            End If

            Tree.Items.Add(item)
        Next
        Tree.EndUpdate()
        zbminMaxCol.Clear()
        countitemCol.Clear()
        procountitemcol.Clear()


    End Sub
    Private Function Getzb() As Boolean
        Me.countitemCol.Clear()
        Dim ds As DataSet
        ' Each row maps "gjname,countitem" to an indicator name. Collection.Add raises an error
        ' for a key already present, and keys are compared without regard to case.
        Dim sql As String = "select b.name, a.countitem,a.gjname from pub_zb_countitem a,  pub_zb_name b,pub_zb_pro_type c where a.zb_pid=b.id and a.pid=c.pid"
        ds = Nothing '执行查询
        db.SqlParameters.Clear()
        If Not db.QueryInterfacePara(sql, ds, "查询指标项目出错") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Me.countitemCol.Add(ds.Tables(0).Rows(i).Item(0), ds.Tables(0).Rows(i).Item(2) & "," & ds.Tables(0).Rows(i).Item(1))
        Next
        ds.Dispose()
        ds = Nothing
        Return True
    End Function

    ''' <summary>
    ''' 获取指标重要变量:最大值和最小值
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetZbminMax() As Boolean
        zbminMaxCol.Clear()

        Dim ds As DataSet
        Dim sql As String = "select a.id,a.name,a.min_value,a.max_value from pub_zb_name a  ,pub_zb_pro_type b where  b.pid=a.pid"
        ds = Nothing '执行查询

        db.SqlParameters.Clear()
        If Not db.QueryInterfacePara(sql, ds, "查询指标项目出错") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        ' zbs is resized to the row count, so every accumulator starts at zero on each run.
        ' zbminMaxCol maps each name to its index, so indicator names must be unique.
        ReDim zbs(ds.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            Dim zb As zbminmaxValue
            zb.id = ds.Tables(0).Rows(i).Item(0)
            zb.name = ds.Tables(0).Rows(i).Item(1)
            zb.min = ds.Tables(0).Rows(i).Item(2)
            zb.max = ds.Tables(0).Rows(i).Item(3)
            zb.results = 0
            zbs(i) = zb
            zbminMaxCol.Add(i, zb.name)
        Next
        ds.Dispose()
        ds = Nothing
        Return True
    End Function
    Private Sub GetCountitem()
        Dim ds As DataSet
        Dim pro As countitem
        Dim sql As String = "select b.id,b.pid,b.countitem ,b.qd_dw from pub_cpt_item_detail b order by b.pid"
        ds = Nothing
        g_db.SqlParameters.Clear()
        ' A failure here is not reported to GetData; without item details, no result row can
        ' match.
        If Not g_db.QueryInterfacePara(sql, ds, "构件实例清单项目表") Then
            Exit Sub
        End If
        If ds Is Nothing Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            pro = Nothing
            pro.id = CInt(ds.Tables(0).Rows(i).Item(0))
            pro.pid = CInt(ds.Tables(0).Rows(i).Item(1))
            pro.a = CStr(ds.Tables(0).Rows(i).Item(2))
            pro.dw = CStr(ds.Tables(0).Rows(i).Item(3))
            ' Stored as a copy keyed by the id text, the key GetData looks up with a result row's
            ' pid.
            Me.procountitemcol.Add(pro, CStr(pro.id))
        Next
        ds.Dispose()
        ds = Nothing
    End Sub
End Class
