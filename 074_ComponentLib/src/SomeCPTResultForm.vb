' Shows computed quantity records as a three-level tree: bill group, then component name, then the
' individual records. On load, GetList flattens the nested Result collections into GJCount records
' and fills each one in from pub_cpt_item_detail. ArrangeList may then reorder them by project
' mode. GetQDValue picks the distinct bill groups, and GetGJnameAndResINqd sums the results per
' component name inside each group. Leaf rows carry fno/fid, so a double-click can locate the
' graphic through CadObj. Stepwise expand and collapse walk the tree using the shared itemIdx
' array, and ExpExcel writes the tree to an .xls file with NPOI.
#Region "引用"

Imports CadLib
Imports Func

#End Region

''' <summary>
''' Result must be set before the form loads, because Load reads only Result; CadObj must be set
''' before any double-click on a record row.
''' </summary>
Public Class SomeCPTResultForm
#Region "公共变量"

    ''' <summary>
    ''' Used only by the double-click handler, to locate a record's graphic and adjust the current
    ''' view.
    ''' </summary>
    Public CadObj As CadCore
    ''' <summary>
    ''' 算量结果 注意：是Collection的Collection
    ''' </summary>
    ''' <remarks></remarks>
    Public Result As Collection
    ''' <summary>
    ''' Fnos and Fids are parallel arrays in which index i of each forms one fno/fid pair. GetList1
    ''' reads Fnos only as a non-empty gate.
    ''' </summary>
    Public Fnos() As Integer = Nothing
    Public Fids() As Integer = Nothing

    ''' <summary>
    ''' One slot per tree level, 0 to 5, holding the position of the current item among its siblings
    ''' during the iterative walks in TreeisCollApse and GetMasLevel. Both walks overwrite it, and a
    ''' level above 5 would fall outside it.
    ''' </summary>
    Private itemIdx(5) As Integer

#End Region

#Region "用到的类"
    ''' <summary>
    ''' Read after the export dialog returns OK. A value of 1 exports only the top-level summary
    ''' rows; any other value exports all three levels with formulas.
    ''' </summary>
    Public Shared style As Integer = 0 ''输出类型
#End Region

    ''' <summary>
    ''' Builds the whole tree in one pass. Each bill group becomes a top item whose subitems are
    ''' unit, total and blank. Each component name becomes a child whose subitems are blank, summed
    ''' result and blank. Each record becomes a grandchild whose subitems are blank, result,
    ''' formula, fno and fid, and the double-click and export code rely on these positions.
    ''' </summary>
    Private Sub SomeCPTResultForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '显示选择清单的算式


        Dim qd_no As Collection = New Collection
        Dim qd_name As Collection = New Collection
        Dim qd_dw As Collection = New Collection
        Dim qd_propert As Collection = New Collection
        Dim array_list As ArrayList = New ArrayList
        Dim marqueeLoading As Func.MarqueeProgressClass = New Func.MarqueeProgressClass
        ' The Finally block always stops the marquee, even if a query or conversion throws. The
        ' exception itself still leaves Load.
        Try
            marqueeLoading.StartProgress("正在取数据")
            ' array_list is passed ByRef through GetList into ArrangeList, so the reordered list
            ' that ArrangeList may create replaces this variable.
            getList(Result, array_list)
            getQDValue(array_list, qd_no, qd_name, qd_dw, qd_propert)

        Finally
            marqueeLoading.EndProgress()
        End Try

        ' With no records, or no group found, the tree stays empty.
        If qd_no Is Nothing Then Exit Sub
        If qd_no.Count = 0 Then Exit Sub

        Dim temp As TreeListViewItem() = Nothing
        ' Sizes temp to one slot per bill group; Preserve has nothing to keep here because temp
        ' starts as Nothing.
        ReDim Preserve temp(qd_no.Count - 1)
        For i = 1 To qd_no.Count
            Dim GJname As Collection = New Collection
            Dim gjResult() As Double = Nothing
            ' GJname gets the distinct component names in first-seen order, and gjResult(m - 1)
            ' holds the summed result for GJname(m).
            getGJnameAndResINqd(qd_no(i), array_list, GJname, gjResult)
            Dim qd_total_result As Double = 0
            temp(i - 1) = New TreeListViewItem
            For m = 1 To GJname.Count
                Dim b As TreeListViewItem = New TreeListViewItem
                ' Rescans every record for each name, and keeps only records whose qd_no text and
                ' name both match. Two top-level groups that share a qd_no text therefore list the
                ' same children.
                For n = 0 To array_list.Count - 1
                    Dim tempp As GJCount = array_list(n)
                    If tempp.qd_no = CStr(qd_no(i)) Then
                        Dim Temp1 As GJCount = array_list(n)
                        If Temp1.name = CStr(GJname(m)) Then
                            Dim a As TreeListViewItem = New TreeListViewItem
                            Dim temp2 As GJCount = array_list(n)
                            a.Text = temp2.address
                            a.SubItems.Add("")
                            Dim temp3 As GJCount = array_list(n)
                            a.SubItems.Add(temp3.result)
                            Dim temp4 As GJCount = array_list(n)
                            a.SubItems.Add(temp4.formula)
                            Dim temp5 As GJCount = array_list(n)
                            a.SubItems.Add(temp5.fno)
                            Dim temp6 As GJCount = array_list(n)
                            a.SubItems.Add(temp6.fid)
                            b.Items.Add(a)
                        End If
                    End If
                Next
                b.Text = GJname(m)
                b.SubItems.Add("")
                ' The component row shows the precomputed sum, not a total rebuilt from its child
                ' rows.
                b.SubItems.Add(gjResult(m - 1))
                b.SubItems.Add("")
                temp(i - 1).Items.Add(b)
                ' Example: component sums 3.0 and 1.0 give the group a total of 4.0.
                qd_total_result = qd_total_result + gjResult(m - 1)
            Next
            temp(i - 1).Text = CStr(qd_no(i)) & " " & CStr(qd_name(i))
            temp(i - 1).SubItems.Add(qd_dw(i))
            temp(i - 1).SubItems.Add(qd_total_result)
            temp(i - 1).SubItems.Add("")
            TreeCPTcalc.Items.Add(temp(i - 1))
            ' Called after the subitems are added, because SetBackColor colours only the subitems
            ' that already exist. The property comes from the record that opened the group in
            ' GetQDValue.
            SetBackColor(temp(i - 1), qd_propert(i))
        Next
        TreeCPTcalc.BeginUpdate()
        ' One expansion step at load: the top level opens, so the component rows are visible and
        ' the record rows are not.
        TreeListExpand(TreeCPTcalc)
        TreeCPTcalc.EndUpdate()

    End Sub

#Region "功能函数"

    ''' <summary>
    ''' 功能：arraylist记录工程量明细
    ''' </summary>
    ''' <param name="resultColl"></param>
    ''' <param name="List"></param>
    ''' <remarks></remarks>
    Private Sub GetList(ByVal resultColl As Collection, ByRef List As ArrayList)
        ' A Nothing or empty Result adds nothing, and ArrangeList is not run.
        If resultColl Is Nothing Then Exit Sub
        If resultColl.Count = 0 Then Exit Sub

        Dim resultThisG As Collection = Nothing '这个构件扣减后的结果
        Dim Tempgj As GJCount = Nothing
        ' Three nesting levels: the outer collection, its inner collections, and the CountRecClass
        ' records they contain.
        For Each resultThisG In resultColl
            Dim renewCollection As Collection = Nothing '扣减完加上namecoll
            For Each renewCollection In resultThisG
                Dim tmpRec As CptLib.CountRecClass
                For Each tmpRec In renewCollection
                    Dim ds As DataSet = Nothing
                    ' One parameterised query per record. A failed query, or an id with no detail
                    ' row, drops that record without notice.
                    Dim sql As String = "select parent_id, property,qd_no,qd_name,qd_dw,countitem from pub_cpt_item_detail where id=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(tmpRec.pid)
                    If Not g_db.QueryInterfacePara(sql, ds, "") Then Continue For
                    If ds.Tables(0).Rows.Count = 0 Then Continue For
                    Tempgj = New GJCount

                    Tempgj.id = tmpRec.pid
                    ' The detail row supplies the parent id, property and bill fields. Name,
                    ' position, result, formula, class, fno and fid come from the record itself.
                    Tempgj.parentId = ds.Tables(0).Rows(0)("parent_id")
                    Tempgj.name = tmpRec.name
                    Tempgj.address = tmpRec.position
                    Tempgj.countitem = ds.Tables(0).Rows(0)("countitem")
                    Tempgj.propert = ds.Tables(0).Rows(0)("property")
                    Tempgj.qd_no = ds.Tables(0).Rows(0)("qd_no")
                    Tempgj.qd_na = ds.Tables(0).Rows(0)("qd_name")
                    Tempgj.dw = ds.Tables(0).Rows(0)("qd_dw")
                    Tempgj.result = CTDbl(tmpRec.result)
                    Tempgj.formula = tmpRec.formula
                    Tempgj.cptClass = tmpRec.cptClass
                    Tempgj.fno = tmpRec.fno
                    Tempgj.fid = tmpRec.fid
                    List.Add(Tempgj)
                Next
            Next
        Next
        ' ArrangeList may assign a new ArrayList to List; because List is ByRef here too, the
        ' caller receives it.
        ArrangeList(List)
    End Sub

    ''' <summary>
    ''' 功能：arraylist记录工程量明细
    ''' </summary>
    ''' <param name="List"></param>
    ''' <remarks></remarks>
    Private Sub GetList(ByVal fnoArray() As Integer, ByVal fidArray() As Integer, ByRef List As ArrayList)
        ' fidArray must be at least as long as fnoArray, since index i of each is read together.
        If fnoArray Is Nothing Then Exit Sub
        If fnoArray.Length = 0 Then Exit Sub

        Dim tmpGJ As GJCount = New GJCount
        Dim ds1 As DataSet = Nothing, ds As DataSet = Nothing

        For i As Integer = 0 To fnoArray.Length - 1
            ' The positional reads below follow this select list: 0 id, 1 property, 2 qd_no, 3
            ' qd_name, 4 qd_dw, 5 cptclass, 6 name, 7 formula, 8 result, 9 fno, 10 fid, 11
            ' countitem, 12 position, 13 parent_id.
            Dim sql As String = "select a.id,a.property,a.qd_no ,a.qd_name,a.qd_dw,b.cptclass,b.name,b.formula, b.result,b.fno,b.fid ,a.countitem,b.position ,a.parent_id " & _
                                "from pub_cpt_item_detail a,ins_compute_result b where a.id=b.pid and b.fno=? and b.fid=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(fnoArray(i))
            g_db.SqlParameters.Add(fidArray(i))
            ' A failed query returns at once. Records already gathered stay in List, and
            ' ArrangeList is skipped for them.
            If Not g_db.QueryInterfacePara(sql, ds1, "") Then Return
            ' One fno/fid pair can match several result rows, and each row becomes its own record.
            For j As Integer = 0 To ds1.Tables(0).Rows.Count - 1
                tmpGJ = New GJCount()
                tmpGJ.id = ds1.Tables(0).Rows(j)(0)
                ''29 - 12修复
                tmpGJ.parentId = ds1.Tables(0).Rows(j)(13)
                tmpGJ.name = ds1.Tables(0).Rows(j)(6)
                tmpGJ.address = ds1.Tables(0).Rows(j)(12)
                tmpGJ.countitem = ds1.Tables(0).Rows(j)(11)
                tmpGJ.propert = ds1.Tables(0).Rows(j)(1)
                tmpGJ.qd_no = ds1.Tables(0).Rows(j)(2)
                tmpGJ.qd_na = ds1.Tables(0).Rows(j)(3)
                tmpGJ.dw = ds1.Tables(0).Rows(j)(4)
                tmpGJ.result = ds1.Tables(0).Rows(j)(8)
                tmpGJ.formula = ds1.Tables(0).Rows(j)(7)
                tmpGJ.cptClass = ds1.Tables(0).Rows(j)(5)
                tmpGJ.fno = ds1.Tables(0).Rows(j)(9)
                tmpGJ.fid = ds1.Tables(0).Rows(j)(10)
                List.Add(tmpGJ)
            Next
            ds1.Dispose()
            ds1 = Nothing
        Next
        ArrangeList(List)
    End Sub
    ''' <summary>
    ''' Same flattening as the Collection overload, but the id is taken from the detail row, which
    ''' equals tmpRec.pid through the where clause.
    ''' </summary>
    Private Sub GetList1(ByVal resultColl As Collection, ByRef List As ArrayList)
        ' The guard checks the form's Fnos field rather than resultColl: an empty Fnos returns
        ' nothing even if resultColl holds records. resultColl must not be Nothing.
        If Fnos Is Nothing Then Exit Sub
        If Fnos.Length = 0 Then Exit Sub

        Dim tmpGJ As GJCount = New GJCount
        Dim resultThisG As Collection = Nothing '这个构件扣减后的结果
        For Each resultThisG In resultColl
            Dim renewCollection As Collection = Nothing '扣减完加上namecoll
            For Each renewCollection In resultThisG
                Dim tmpRec As CptLib.CountRecClass
                For Each tmpRec In renewCollection
                    Dim ds As DataSet = Nothing
                    Dim sql As String = "select id,parent_id,property,qd_no,qd_name,qd_dw,countitem from pub_cpt_item_detail where id=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(tmpRec.pid)
                    If Not g_db.QueryInterfacePara(sql, ds, "") Then Continue For
                    If ds.Tables(0).Rows.Count = 0 Then Continue For

                    tmpGJ = New GJCount()
                    tmpGJ.id = ds.Tables(0).Rows(0)("id")
                    tmpGJ.parentId = ds.Tables(0).Rows(0)("parent_id")
                    tmpGJ.propert = ds.Tables(0).Rows(0)("property")
                    tmpGJ.name = tmpRec.name
                    tmpGJ.address = tmpRec.position
                    tmpGJ.countitem = ds.Tables(0).Rows(0)("countitem")
                    tmpGJ.qd_no = ds.Tables(0).Rows(0)("qd_no")
                    tmpGJ.qd_na = ds.Tables(0).Rows(0)("qd_name")
                    tmpGJ.dw = ds.Tables(0).Rows(0)("qd_dw")


                    tmpGJ.result = CTDbl(tmpRec.result)
                    tmpGJ.formula = tmpRec.formula
                    tmpGJ.cptClass = tmpRec.cptClass
                    tmpGJ.fno = tmpRec.fno
                    tmpGJ.fid = tmpRec.fid
                    List.Add(tmpGJ)
                Next
            Next
        Next
        ArrangeList(List)
    End Sub
    ''' <summary>
    ''' 功能：对arraylist整理，将定额的信息去掉但带出来
    ''' </summary>
    ''' <param name="List"></param>
    ''' <remarks></remarks>
    Private Sub ArrangeList(ByRef List As ArrayList)
        If List Is Nothing Then Exit Sub
        If List.Count = 0 Then Exit Sub
        ' Reads mode from the first row of prj_project, so the table must hold at least one row.
        Dim sql As String = "select mode from prj_project"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sql, ds, "")

        ' Mode 0 rebuilds the list in bill order; any other mode leaves List exactly as gathered.
        If CInt(ds.Tables(0).Rows(0).Item("mode")) = 0 Then
            Dim List_add As ArrayList = New ArrayList
            For i As Integer = 0 To List.Count - 1
                Dim tempp As GJCount = List(i)
                '清单 
                If tempp.propert = "清单" Then
                    List_add.Add(List(i))
                    ' A 定额 record is added once for each 清单 record it matches, so two matching 清单
                    ' records place it twice.
                    For j As Integer = 0 To List.Count - 1
                        Dim tempp_1 As GJCount = List(j)
                        '定额
                        If tempp_1.propert = "定额" Then
                            Dim Temp1 As GJCount = List(j)
                            Dim Temp2 As GJCount = List(i)
                            If Temp1.parentId = Temp2.id Then
                                Dim Temp3 As GJCount = List(j)
                                Dim Temp4 As GJCount = List(i)
                                If Temp3.fid = Temp4.fid Then
                                    List_add.Add(List(j))
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            '措施
            For i As Integer = 0 To List.Count - 1
                Dim Temp1 As GJCount = List(i)
                If Temp1.propert = "措施" Then
                    List_add.Add(List(i))
                End If
            Next
            ' Replaces the caller's list through ByRef rather than editing it in place.
            List = List_add
        End If
    End Sub

    ''' <summary>
    ''' 取得清单信息
    ''' </summary>
    ''' <param name="list">输入arraylist</param>
    ''' <param name="QD_NO"></param>
    ''' <param name="QD_Name"></param>
    ''' <param name="QD_DW"></param>
    ''' <remarks></remarks>
    Private Sub GetQDValue(ByVal list As ArrayList, ByRef QD_NO As Collection, ByRef QD_Name As Collection, ByRef QD_DW As Collection, ByRef propert As Collection)
        If list Is Nothing Then Exit Sub
        If list.Count = 0 Then Exit Sub

        ' Runs parallel to QD_NO and keeps the parentId of the record that opened each group, so
        ' later 定额 records can be compared against it.
        Dim parentId As Collection = New Collection

        Dim ds_qd As DataSet = Nothing
        Dim sql As String = ""
        Dim contains As Boolean

        For i As Integer = 0 To list.Count - 1
            '''获取工程信息集合中清单自身的定额编号，
            contains = False
            Dim temp As GJCount
            Dim temp_1 As GJCount
            Dim temp_2 As GJCount

            ' The first record always opens a group, so QD_NO has at least one entry whenever this
            ' branch runs.
            If i > 0 Then
                For j As Integer = 1 To QD_NO.Count
                    temp = list(i)
                    ' A qd_no match alone settles duplicates only for records that are not 定额. For
                    ' 定额 records, the parent must also match.
                    If temp.qd_no = CStr(QD_NO(j)) Then
                        temp_1 = list(i)
                        If temp_1.propert = "定额" Then
                            temp_2 = list(i)
                            ''10-30修复,修复数据库和cpmlib同时使用的bug，因为数据库的的Parentid用的是定额指针
                            If temp_2.parentId = CStr(parentId(j)) Then
                                contains = True
                                Exit For
                            End If

                            ' Different parents still count as one group when both parent detail
                            ' rows carry the same qd_no. Example: parents 7 and 9 whose rows both
                            ' hold "010" merge, but if their qd_no values differ, a second group
                            ' with this qd_no is opened.
                            ds_qd = Nothing
                            sql = "select qd_no " & _
                                "from pub_cpt_item_detail where id=? or id=?"

                            g_db.SqlParameters.Clear()
                            Dim tempCpt As GJCount
                            tempCpt = list(i)
                            g_db.SqlParameters.Add(tempCpt.parentId)
                            g_db.SqlParameters.Add(CStr(parentId(j)))
                            ' A failed query moves on to the next group rather than skipping the
                            ' record.
                            If Not g_db.QueryInterfacePara(sql, ds_qd, "") Then Continue For
                            ' Fewer than two rows means one of the parent ids has no detail row,
                            ' so no match is made through the query.
                            If ds_qd.Tables(0).Rows.Count >= 2 Then
                                If CStr(ds_qd.Tables(0).Rows(0).Item(0)) = CStr(ds_qd.Tables(0).Rows(1).Item(0)) Then
                                    contains = True
                                    ds_qd.Dispose()
                                    Exit For
                                End If
                            End If

                        Else
                            ' A 清单 or 措施 record whose qd_no is already listed is a duplicate.
                            contains = True
                            Exit For
                        End If
                    End If
                Next
                ' No group matched, so this record opens a new one, and its unit, name and
                ' property label the group.
                If contains = False Then
                    '无重复，放入集合中
                    Dim temp_3 As GJCount
                    temp_3 = list(i)
                    QD_NO.Add(temp_3.qd_no)
                    Dim temp_4 As GJCount
                    temp_4 = list(i)
                    QD_Name.Add(temp_4.qd_na)
                    Dim temp_5 As GJCount
                    temp_5 = list(i)
                    QD_DW.Add(temp_5.dw)
                    Dim temp_6 As GJCount
                    temp_6 = list(i)
                    propert.Add(temp_6.propert)
                    Dim temp_7 As GJCount
                    temp_7 = list(i)
                    parentId.Add(temp_7.parentId)
                End If
            Else '第一个清单
                Dim Temp1 As GJCount
                Temp1 = list(i)
                QD_NO.Add(Temp1.qd_no)
                Dim Temp2 As GJCount
                Temp2 = list(i)
                QD_Name.Add(Temp2.qd_na)
                Dim Temp_3 As GJCount
                Temp_3 = list(i)
                QD_DW.Add(Temp_3.dw)
                Dim Temp_4 As GJCount
                Temp_4 = list(i)
                propert.Add(Temp_4.propert)

                Dim Temp_5 As GJCount
                Temp_5 = list(i)
                parentId.Add(Temp_5.parentId)
            End If
        Next
    End Sub

    ''' <summary>
    '''获取工程信息集合中列定额编号一样但列工程名称不一样的数量以及分别的值
    ''' </summary>
    ''' <param name="QD_NO">输入定额编号</param>
    ''' <remarks></remarks>
    Private Sub GetGJnameAndResINqd(ByVal QD_NO As String, ByVal list As ArrayList, ByRef GJname As Collection, ByRef gjResult() As Double)
        For i As Integer = 0 To list.Count - 1
            Dim contains As Boolean = False
            Dim temp As GJCount
            temp = list(i)
            If temp.qd_no = QD_NO Then
                '初始加入第一条记录
                If GJname.Count >= 1 Then
                    For m As Integer = 1 To GJname.Count
                        Dim Temp1 As GJCount
                        Temp1 = list(i)
                        If Temp1.name = CStr(GJname(m)) Then
                            contains = True
                            Exit For
                        End If
                    Next
                    If contains = False Then
                        Dim Temp1 As GJCount
                        Temp1 = list(i)
                        GJname.Add(Temp1.name)
                    End If
                Else
                    Dim Temp1 As GJCount
                    Temp1 = list(i)
                    GJname.Add(Temp1.name)
                End If
            End If
        Next

        Dim j As Integer
        ' Sized from the name count, so a group with no matching records gives an empty array and
        ' the caller's inner loop does not run.
        ReDim gjResult(GJname.Count - 1)
        ' Both name and qd_no must match, so records with the same name in other groups are not
        ' counted.
        For i As Integer = 0 To list.Count - 1
            For j = 1 To GJname.Count
                Dim Temp1 As GJCount
                Temp1 = list(i)
                If Temp1.name = CStr(GJname(j)) Then
                    Dim Temp2 As GJCount
                    Temp2 = list(i)
                    If Temp2.qd_no = QD_NO Then
                        Dim Temp3 As GJCount
                        Temp3 = list(i)
                        gjResult(j - 1) += Temp3.result
                    End If
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' 功能：定颜色
    ''' </summary>
    ''' <param name="item"></param>
    ''' <param name="propert"></param>
    ''' <remarks></remarks>
    Private Sub SetBackColor(ByVal item As TreeListViewItem, ByVal propert As String)
        ' Only 清单 and 措施 get a colour. Other properties keep the default background.
        Dim CON_COLOR_QD As Color = Color.FromArgb(215, 215, 255)
        Dim CON_COLOR_CS As Color = Color.FromArgb(215, 255, 215)
        ' Colours every existing subitem, so the whole row is tinted.
        For i As Integer = 1 To item.SubItems.Count
            If propert = "清单" Then
                item.SubItems(i - 1).BackColor = CON_COLOR_QD
            ElseIf propert = "措施" Then
                item.SubItems(i - 1).BackColor = CON_COLOR_CS
            End If
        Next
    End Sub

    ''' <summary>
    ''' 功能：全部展开
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AllOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllOpen.Click
        TreeCPTcalc.ExpandAll()
    End Sub

    ''' <summary>
    ''' 功能：逐层展开
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OneOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OneOpen.Click
        ' Each click opens one more level on every branch, because TreeListExpand opens the
        ' shallowest collapsed item along each path.
        TreeCPTcalc.BeginUpdate()
        TreeListExpand(TreeCPTcalc)
        TreeCPTcalc.EndUpdate()
    End Sub

    ''' <summary>
    ''' 功能：treeview展开实现
    ''' </summary>
    ''' <param name="treeListItem"></param>
    ''' <remarks></remarks>
    Private Sub TreeListExpand(ByVal treeListItem As TreeListView)
        ' Collapsed top items are expanded, and already-expanded ones pass the step down to their
        ' children. Example: with only the top level open, one call opens the component rows.
        If treeListItem.Items.Count = 0 Then Exit Sub
        For i As Integer = 0 To treeListItem.Items.Count - 1
            If treeListItem.Items(i).IsExpanded = False Then
                treeListItem.Items(i).Expand()
            Else
                TreeIsExpand(treeListItem.Items(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' 功能：treeview展开实现
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Private Sub TreeIsExpand(ByVal item As TreeListViewItem)
        ' Same step one level down, recursing until it reaches a collapsed item or a childless
        ' one.
        If item.Items.Count = 0 Then Exit Sub
        For i As Integer = 0 To item.Items.Count - 1
            If item.Items(i).IsExpanded = False Then
                item.Items(i).Expand()
            Else
                TreeIsExpand(item.Items(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' 功能：全部关闭
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AllClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllClose.Click
        TreeCPTcalc.CollapseAll()
    End Sub

    ''' <summary>
    ''' 功能：逐层关闭按钮实现
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OneClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OneClose.Click
        ' Each click closes the deepest open level only.
        TreeisCollApse(TreeCPTcalc, 5)
    End Sub

    ''' <summary>
    ''' 功能：逐层关闭的实现
    ''' </summary>
    ''' <param name="data">treeview名字</param>
    ''' <param name="index">最低层</param>
    ''' <remarks></remarks>
    Private Sub TreeisCollApse(ByVal data As TreeListView, ByVal index As Integer)
        If data.ItemsCount = 0 Then Exit Sub
        Dim item As TreeListViewItem = data.Items(0)

        Dim Max_level As Integer = 0
        ' GetMasLevel walks the same tree and overwrites itemIdx, so the walk below must start
        ' only after it returns.
        Max_level = GetMasLevel(data)
        ' Restarts from the first top item, because GetMasLevel has moved through the tree.
        item = data.Items(0)

        '用枚举关闭比较弹，实现从内向外关闭，需要逐一枚举
        itemIdx(item.Level) = 0

        data.BeginUpdate()
        Do
            ' Items at any other level are left open, so an outer level closes only after
            ' everything below it is already closed.
            If Not (item.Items.Count = 0) And (item.Level = Max_level) AndAlso (item.IsExpanded = True) Then
                item.Collapse()
            End If
            ' The walk goes into children even when an item is collapsed, so every item is
            ' visited.
            If item.ChildrenCount > 0 Then
                item = item.Items(0)
                itemIdx(item.Level) = 0
            Else
                ' A leaf: climb until an unvisited next sibling is found. The walk ends after the
                ' last top-level item.
                Dim parItem As TreeListViewItem = item.Parent
                Do
                    If item.Level = 0 Then

                        ' This is the only way out of the walk, so EndUpdate here matches the
                        ' BeginUpdate above.
                        If itemIdx(0) = data.Items.Count - 1 Then
                            data.EndUpdate()
                            Exit Sub
                        Else
                            itemIdx(0) += 1
                            item = data.Items(itemIdx(0))
                            Exit Do
                        End If
                    End If
                    ' The last child under this parent: move up a level. The parent's own position
                    ' is still held in itemIdx at its level.
                    If itemIdx(item.Level) = parItem.Items.Count - 1 Then
                        item = parItem
                        parItem = item.Parent
                    Else
                        itemIdx(item.Level) += 1
                        item = parItem.Items(itemIdx(item.Level))
                        Exit Do
                    End If
                Loop
            End If
        Loop
    End Sub

    ''' <summary>
    ''' 检查最深的层
    ''' </summary>
    ''' <param name="data"></param>
    ''' <returns>最深的层</returns>
    ''' <remarks></remarks>
    Private Function GetMasLevel(ByVal data As TreeListView) As Integer
        ' Uses the same depth-first walk and itemIdx stack as TreeisCollApse. It returns the
        ' highest Level among items that are open and have children, and 0 when none are open or
        ' only top items are.
        If data.ItemsCount = 0 Then Return 0
        Dim item = data.Items(0)
        Dim Max_Lev As Integer = 0
        itemIdx(item.Level) = 0

        Do
            If Not (item.Items.Count = 0) AndAlso item.IsExpanded = True Then
                If Max_Lev < item.Level Then Max_Lev = item.Level
            End If

            If item.ChildrenCount > 0 Then
                item = item.Items(0)
                itemIdx(item.Level) = 0

            Else
                Dim parItem As TreeListViewItem = item.Parent
                Do
                    If item.Level = 0 Then
                        If itemIdx(0) = data.Items.Count - 1 Then
                            ' Reached after the last top-level item has been visited.
                            Return Max_Lev
                        Else
                            itemIdx(0) += 1
                            item = data.Items(itemIdx(0))
                            Exit Do
                        End If
                    End If

                    If itemIdx(item.Level) = parItem.Items.Count - 1 Then
                        item = parItem
                        parItem = item.Parent
                    Else
                        itemIdx(item.Level) += 1
                        item = parItem.Items(itemIdx(item.Level))
                        Exit Do
                    End If
                Loop
            End If
        Loop
    End Function

    ''' <summary>
    ''' 功能：定位
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TreeCPTcalc_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeCPTcalc.DoubleClick
        If TreeCPTcalc.SelectedItems.Count = 0 Then Exit Sub

        ' Only record rows get six subitems, with fno at position 4 and fid at 5. Group and
        ' component rows have four, so they are ignored.
        If TreeCPTcalc.SelectedItems(0).SubItems.Count <= 4 Then Exit Sub
        Dim fno As Integer = 0
        Dim fid As Integer = 0
        ' Converts the cell text to Integer implicitly. The text comes from the fno and fid values
        ' that Load stored.
        fno = TreeCPTcalc.SelectedItems(0).SubItems(4).Text
        fid = TreeCPTcalc.SelectedItems(0).SubItems(5).Text
        CadObj.LocateGraphy(fno, fid)

        Dim viewX As Double = 0, viewy As Double = 0, viewz As Double = 0
        ' Keeps the first two view values and replaces the third with a fixed 0.08.
        CadObj.GetCurView(viewX, viewy, viewz)
        CadObj.SetCurView(viewX, viewy, 0.08)

        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub BtnEnterExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEnterExcel.Click
        Dim dlg As CSQDDEdlg
        dlg = New CSQDDEdlg
        ' Any result other than OK cancels the export.
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        If style = 1 Then
            ExpExcel(True)
        Else
            ExpExcel(False)
        End If

    End Sub

    ''' <summary>
    ''' 功能：导出Excel
    ''' </summary>
    ''' <param name="dorletor">输出内容</param>
    ''' <remarks></remarks>
    Private Sub ExpExcel(ByVal dorletor As Boolean)
        ' Nothing is exported from an empty tree.
        If TreeCPTcalc.ItemsCount = 0 Then Exit Sub
        Dim frm As SaveFileDialog = New SaveFileDialog
        frm.Filter = "计算式(*.xls)|*.xls"
        frm.DefaultExt = "xls"
        frm.Title = "导出Excel"
        frm.FileName = "工程量计算式"

        ' Only Cancel stops the export; any other result goes on with the chosen file name.
        If frm.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim file As IO.FileStream
        Dim Path As String = frm.FileName

        '建立xls文件         
        Dim myworkbook As NPOI.HSSF.UserModel.HSSFWorkbook
        Dim mysheet As NPOI.HSSF.UserModel.HSSFSheet
        Dim myrow As NPOI.SS.UserModel.IRow
        Dim mycell As NPOI.SS.UserModel.ICell

        myworkbook = New NPOI.HSSF.UserModel.HSSFWorkbook
        mysheet = myworkbook.CreateSheet("列表1")
        Dim index As Integer = 0
        ' Summary export: a header row, then one row per top-level group with name, unit and
        ' total. Component and record rows are not written.
        If dorletor Then
            myrow = mysheet.CreateRow(index)
            mycell = myrow.CreateCell(0)
            mycell.SetCellValue("项目名称/构件位置")
            mycell = myrow.CreateCell(1)
            mycell.SetCellValue("单位")
            mycell = myrow.CreateCell(2)
            mycell.SetCellValue("工程量")

            For i As Integer = 0 To TreeCPTcalc.Items.Count - 1
                index = index + 1
                myrow = mysheet.CreateRow(index)
                mycell = myrow.CreateCell(0)
                mycell.SetCellValue(TreeCPTcalc.Items(i).SubItems(0).Text)
                mycell = myrow.CreateCell(1)
                mycell.SetCellValue(TreeCPTcalc.Items(i).SubItems(1).Text)
                mycell = myrow.CreateCell(2)
                mycell.SetCellValue(TreeCPTcalc.Items(i).SubItems(2).Text)
            Next
        Else

            myrow = mysheet.CreateRow(index)
            mycell = myrow.CreateCell(0)
            mycell.SetCellValue("项目名称/构件位置")
            mycell = myrow.CreateCell(1)
            mycell.SetCellValue("单位")
            mycell = myrow.CreateCell(2)
            mycell.SetCellValue("工程量")
            mycell = myrow.CreateCell(3)
            mycell.SetCellValue("计算式")

            For i As Integer = 0 To TreeCPTcalc.Items.Count - 1
                index = index + 1
                myrow = mysheet.CreateRow(index)
                mycell = myrow.CreateCell(0)
                mycell.SetCellValue(TreeCPTcalc.Items(i).SubItems(0).Text)
                mycell = myrow.CreateCell(1)
                mycell.SetCellValue(TreeCPTcalc.Items(i).SubItems(1).Text)
                mycell = myrow.CreateCell(2)
                mycell.SetCellValue(TreeCPTcalc.Items(i).SubItems(2).Text)
                mycell = myrow.CreateCell(3)
                mycell.SetCellValue(TreeCPTcalc.Items(i).SubItems(3).Text)
                Dim parentitem As TreeListViewItem = TreeCPTcalc.Items(i)
                If parentitem.Items.Count > 0 Then
                    For j As Integer = 0 To parentitem.Items.Count - 1
                        index = index + 1
                        myrow = mysheet.CreateRow(index)
                        mycell = myrow.CreateCell(0)
                        mycell.SetCellValue(parentitem.Items(j).SubItems(0).Text)
                        mycell = myrow.CreateCell(1)
                        mycell.SetCellValue("")
                        mycell = myrow.CreateCell(2)
                        mycell.SetCellValue(parentitem.Items(j).SubItems(2).Text)
                        mycell = myrow.CreateCell(3)
                        mycell.SetCellValue(parentitem.Items(j).SubItems(3).Text)
                        Dim s_parentitem As TreeListViewItem = parentitem.Items(j)
                        If s_parentitem.Items.Count > 0 Then
                            For p As Integer = 0 To s_parentitem.Items.Count - 1
                                index = index + 1
                                myrow = mysheet.CreateRow(index)
                                mycell = myrow.CreateCell(0)
                                mycell.SetCellValue(s_parentitem.Items(p).SubItems(0).Text)
                                mycell = myrow.CreateCell(1)
                                mycell.SetCellValue(s_parentitem.Items(p).SubItems(1).Text)
                                mycell = myrow.CreateCell(2)
                                mycell.SetCellValue(s_parentitem.Items(p).SubItems(2).Text)
                                mycell = myrow.CreateCell(3)
                                mycell.SetCellValue(s_parentitem.Items(p).SubItems(3).Text)
                            Next
                        End If
                    Next
                End If
            Next
        End If
        ' FileMode.Create overwrites an existing file of the same name, and the Finally block
        ' closes the stream even if Write throws.
        file = New IO.FileStream(Path, IO.FileMode.Create)
        Try
            myworkbook.Write(file)
        Finally
            file.Close()
        End Try
        mysheet = Nothing
        myworkbook.Dispose()
        myworkbook = Nothing
        file.Close()
        file.Dispose()
        file = Nothing
    End Sub

#End Region

End Class
