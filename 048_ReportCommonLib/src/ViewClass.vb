Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' The base of the report views that fill a report window's tree list (DevExpress) from the result rows that
''' GetDataClass reads (034 ChaKanForm's tabs). Written from its callers (the class is not in the tree): the window
''' hands its floor selection (floorCol, floorFromTo ranges) and its component classes (dicGjName) to every view.
''' </summary>
Public Class ViewClass
    ''' <summary>The floors that the window shows (floorFromTo ranges); empty or Nothing: every floor.</summary>
    Public Shared floorCol As Collection
    ''' <summary>The component classes that the window shows (keyed by class); empty or Nothing: every class.</summary>
    Public Shared dicGjName As Dictionary(Of String, String)

    Public treelist As TreeList
    ''' <summary>The rows that DataInsert keeps, in the order of the source collections.</summary>
    Public list As New ArrayList

    ''' <summary>
    ''' Keeps the rows of one source collection in list: negative rows only with nebn, rows of (nearly) zero only with
    ''' zerobn, and with floorbn only the rows of the chosen floors and classes. With iscombine the girder rows of one
    ''' parent beam (CombineGirders) are merged before they reach list.
    ''' </summary>
    Protected Sub AddCol(col As Collection, nebn As Boolean, zerobn As Boolean, floorbn As Boolean, Optional iscombine As Boolean = False)
        If col Is Nothing Then Return
        Dim girders As New List(Of DataResluts)
        For Each data As DataResluts In col
            If floorbn AndAlso (Not IsInFloor(data) OrElse Not IsInCptClass(data)) Then Continue For
            If data.result < 0 AndAlso Not nebn Then Continue For
            If Math.Abs(data.result) < 0.0005 AndAlso Not zerobn Then Continue For
            If iscombine AndAlso GirderClasses.Contains(data.cptclass) Then
                girders.Add(data)
            Else
                list.Add(data)
            End If
        Next
        list.AddRange(CombineGirders(girders))
    End Sub

    ''' <summary>The girder classes whose segments the reports merge (合并梁计算式).</summary>
    Protected Shared ReadOnly GirderClasses As String() = {"基础梁", "框架梁", "次梁", "独立梁", "连梁"}

    ''' <summary>
    ''' The segments of one girder (same item, characteristic value, floor, name, remark, concrete grade and parent
    ''' beam pfid) become one row: the quantities added, the formulas joined as 【name(description)】formula+…, the
    ''' position that of the segment that is the parent beam itself. The description is the component's (pub_cpt_item).
    ''' </summary>
    Protected Shared Function CombineGirders(rows As List(Of DataResluts)) As List(Of DataResluts)
        Dim merged As New List(Of DataResluts)
        For Each g In rows.GroupBy(Function(d) d.cptclass & "|" & d.qd_no & "|" & d.value & "|" & d.floorfrom & "|" & d.Gj_name & "|" &
                                               d.remark & "|" & d.TQD & "|" & d.pfid).Select(Function(x) x.ToList())
            Dim first = g(0)
            If g.Count > 1 Then
                first.result = g.Sum(Function(d) d.result)
                first.formula = String.Join("+", g.Select(Function(d) "【" & d.Gj_name & "(" & GetGirdMS(d.Gj_id) & ")】" & d.formula))
                Dim parent = g.FindIndex(Function(d) d.fid = d.pfid)
                If parent >= 0 Then first.position = g(parent).position
            End If
            merged.Add(first)
        Next
        Return merged
    End Function

    ''' <summary>A component's description (pub_cpt_item.descript), "" when there is none.</summary>
    Protected Shared Function GetGirdMS(id As Integer) As String
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        If Not g_db.QueryInterfacePara("select descript from pub_cpt_item where id=?", ds, "") OrElse ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return ""
        Dim value = ds.Tables(0).Rows(0)(0)
        Return If(IsDBNull(value), "", CStr(value))
    End Function

    Public Overridable Sub DataInsert(nebn As Boolean, zerobn As Boolean, floorbn As Boolean, iscombine As Boolean)
    End Sub

    Public Function IsInFloor(result As DataResluts) As Boolean
        If floorCol Is Nothing OrElse floorCol.Count = 0 Then Return True
        Dim floor As Integer
        If Not Integer.TryParse(result.floorfrom, floor) Then Return True
        For Each ff As floorFromTo In floorCol
            If floor >= ff.layerfrom AndAlso floor <= ff.layerto Then Return True
        Next
        Return False
    End Function

    Public Function IsInCptClass(result As DataResluts) As Boolean
        If dicGjName Is Nothing OrElse dicGjName.Count = 0 Then Return True
        Return result.cptclass IsNot Nothing AndAlso dicGjName.ContainsKey(result.cptclass)
    End Function

    ''' <summary>
    ''' The floors a result stands for: one, or every floor of its range (a standard floor), the foundation (-100) counted
    ''' as the floor below the first.
    ''' </summary>
    Public Shared Function FloorCount(d As DataResluts) As Integer
        Dim f, t As Integer
        If Not Integer.TryParse(d.floorfrom, f) OrElse Not Integer.TryParse(d.floorto, t) OrElse f = t Then Return 1
        If f = -100 Then f = 0
        If t = -100 Then t = 0
        Return Math.Abs(t - f) + 1
    End Function

    ''' <summary>A result's quantity over all the floors it stands for.</summary>
    Public Shared Function Quantity(d As DataResluts) As Double
        Return d.result * FloorCount(d)
    End Function

    ''' <summary>"1.8×2层" for the rows of a floor range (their sum on one floor, times the floors), else "".</summary>
    Protected Shared Function FloorNote(rows As List(Of DataResluts)) As String
        Dim n = FloorCount(rows(0))
        Return If(n = 1, "", PubJssClass.CTDbl(rows.Sum(Function(d) d.result)) & "×" & n & "层")
    End Function

    ''' <summary>The floor as the reports print it: -100 is the foundation (基础), a range reads "from-to".</summary>
    Public Shared Function GetFloorStr(floorfrom As String, floorto As String) As String
        Dim one = Function(f As String) If(f = "-100", "基础", f)
        If floorto Is Nothing OrElse floorto = "" OrElse floorto = floorfrom Then Return one(floorfrom) & "层"
        Return one(floorfrom) & "-" & one(floorto) & "层"
    End Function

    ''' <summary>
    ''' The bill item's name as the report shows it: with tzbn its characteristics (项目特征, the rows of tzTableName
    ''' for its code) follow it line by line, with isContainRemark its remark.
    ''' </summary>
    Protected Shared Function GetItemName(data As DataResluts, tzbn As Boolean, isContainRemark As Boolean, tzTableName As String) As String
        Dim name As String = data.qd_na
        If tzbn Then
            Dim character = GetCharacter(data, tzTableName)
            If character <> "" Then name &= vbCrLf & character
        End If
        If isContainRemark AndAlso Not String.IsNullOrEmpty(data.remark) Then name &= vbCrLf & data.remark
        Return name
    End Function

    ''' <summary>The tree list gets the report's columns if it has fewer.</summary>
    Protected Sub EnsureColumns(ParamArray captions As String())
        For i = treelist.Columns.Count To captions.Length - 1
            Dim col = treelist.Columns.Add()
            col.Caption = captions(i)
            col.FieldName = captions(i)
            col.Visible = True
        Next
    End Sub

    Protected Shared Function IsQuota(d As DataResluts) As Boolean
        Return d.pro IsNot Nothing AndAlso d.pro.Contains("定额")
    End Function

    ''' <summary>
    ''' The rows by item (清单 or 定额, with its code, name, unit and characteristic value), in the bill order: each
    ''' bill item followed by the quota items under it.
    ''' </summary>
    Protected Shared Function GroupItems(rows As IEnumerable(Of DataResluts)) As List(Of List(Of DataResluts))
        Return rows.GroupBy(Function(d) d.pro & "|" & d.qd_no & "|" & d.parent_no & "|" & d.qd_na & "|" & d.dw & "|" & d.TQD).
            Select(Function(g) g.ToList()).
            OrderBy(Function(g) g(0).qd_orderid).
            ThenBy(Function(g) If(IsQuota(g(0)), g(0).parent_no, g(0).qd_no)).
            ThenBy(Function(g) If(IsQuota(g(0)), 1, 0)).
            ThenBy(Function(g) g(0).qdde_orderid).
            ThenBy(Function(g) g(0).qd_no).ToList()
    End Function

    ''' <summary>The rows by section (分部, fb_name) in the section order.</summary>
    Protected Shared Function GroupSections(rows As IEnumerable(Of DataResluts)) As List(Of List(Of DataResluts))
        Return rows.GroupBy(Function(d) If(d.fb_name, "")).Select(Function(g) g.ToList()).
            OrderBy(Function(g) g(0).fb_orderid).ThenBy(Function(g) g(0).fb_name).ToList()
    End Function

    ''' <summary>
    ''' Numbers items as the reports do: a bill item n, the quota items under it n.1, n.2 and so on, a quota item
    ''' without its bill item a number of its own.
    ''' </summary>
    Protected Class ItemNumbering
        Private m_bill, m_quota As Integer
        Private m_lastBill As String
        Public Function [Next](d As DataResluts) As String
            If IsQuota(d) AndAlso m_lastBill IsNot Nothing AndAlso d.parent_no = m_lastBill Then
                m_quota += 1
                Return m_bill & "." & m_quota
            End If
            m_bill += 1
            m_quota = 0
            m_lastBill = If(IsQuota(d), Nothing, d.qd_no)
            Return m_bill.ToString()
        End Function
    End Class

    ''' <summary>
    ''' Puts an item's floors under its node and each element under its floor (component name and position, unit,
    ''' quantity, formula, component id, element id), the layout that the windows' double-click reads.
    ''' </summary>
    Protected Sub AddDetailNodes(parent As TreeListNode, rows As List(Of DataResluts))
        For Each floor In rows.GroupBy(Function(d) d.floorfrom & "|" & d.floorto).Select(Function(x) x.ToList())
            Dim f = treelist.AppendNode(New Object() {"", GetFloorStr(floor(0).floorfrom, floor(0).floorto), floor(0).dw,
                                                      PubJssClass.CTDbl(floor.Sum(AddressOf Quantity)), FloorNote(floor), "", ""}, parent)
            For Each d In floor
                treelist.AppendNode(New Object() {"", d.Gj_name & " " & d.position, d.dw, PubJssClass.CTDbl(d.result), d.formula,
                                                  CStr(d.Gj_id), CStr(d.fid)}, f)
            Next
        Next
    End Sub

    ''' <summary>The characteristics (项目特征) of a bill item from tzTableName, one "name：value" a line.</summary>
    Protected Shared Function GetCharacter(data As DataResluts, tzTableName As String) As String
        Dim text As String = ""
        If String.IsNullOrEmpty(tzTableName) OrElse data.pro Is Nothing OrElse Not data.pro.Contains("清单") Then Return text
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(data.qd_no)
        If g_db.QueryInterfacePara("select tz_na,tz_nr from " & tzTableName & " where fx_no=? order by orderid", ds, "") AndAlso ds IsNot Nothing Then
            For Each r As DataRow In ds.Tables(0).Rows
                text &= If(text = "", "", vbCrLf) & CStr(r("tz_na")) & "：" & If(IsDBNull(r("tz_nr")), "", CStr(r("tz_nr")))
            Next
        End If
        Return text
    End Function

    ''' <summary>
    ''' The summary layout of the quantity reports (工程量汇总): per section, each item with its number, code, name,
    ''' characteristics, unit and quantity (columns 0 to 5).
    ''' </summary>
    Protected Sub AddSummaryTree(rows As IEnumerable(Of DataResluts), tzbn As Boolean, isContainRemark As Boolean, tzTableName As String)
        treelist.BeginUpdate()
        Try
            treelist.Nodes.Clear()
            EnsureColumns("序号", "项目编码", "项目名称", "项目特征", "单位", "工程量", "备注")
            For Each section In GroupSections(rows)
                Dim s = treelist.AppendNode(New Object() {"", section(0).fb_name, "", "", "", "", ""}, CType(Nothing, TreeListNode))
                Dim numbering As New ItemNumbering
                For Each g In GroupItems(section)
                    Dim d = g(0)
                    treelist.AppendNode(New Object() {numbering.Next(d), d.qd_no, d.qd_na, If(tzbn, GetCharacter(d, tzTableName), ""), d.dw,
                                                      PubJssClass.CTDbl(g.Sum(AddressOf Quantity)), If(isContainRemark, d.remark, "")}, s)
                Next
            Next
        Finally
            treelist.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' The detail layout of the bill reports (分部清单 and the like): per section, each item (number, code and name,
    ''' unit, quantity) with its floors and elements under it (AddDetailNodes).
    ''' </summary>
    Protected Sub AddDetailTree(rows As IEnumerable(Of DataResluts), tzbn As Boolean, isContainRemark As Boolean, tzTableName As String)
        treelist.BeginUpdate()
        Try
            treelist.Nodes.Clear()
            EnsureColumns("序号", "项目名称", "单位", "工程量", "计算式", "构件", "图元")
            For Each section In GroupSections(rows)
                Dim s = treelist.AppendNode(New Object() {"", section(0).fb_name, "", "", "", "", ""}, CType(Nothing, TreeListNode))
                Dim numbering As New ItemNumbering
                For Each g In GroupItems(section)
                    Dim d = g(0)
                    Dim item = treelist.AppendNode(New Object() {numbering.Next(d), d.qd_no & vbCrLf & GetItemName(d, tzbn, isContainRemark, tzTableName),
                                                                 d.dw, PubJssClass.CTDbl(g.Sum(AddressOf Quantity)), "", "", ""}, s)
                    AddDetailNodes(item, g)
                Next
            Next
        Finally
            treelist.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Puts rows built as TreeListViewItem (the older report rows: the item's cells are its sub-items, its child rows
    ''' its Items) into a tree list, appending columns where the rows have more cells. 034's ZbView fills its tree so.
    ''' </summary>
    Public Shared Sub LoadTreelist(list As Collection, tl As TreeList)
        tl.BeginUpdate()
        Try
            tl.Nodes.Clear()
            For Each item As System.Windows.Forms.TreeListViewItem In list
                AddListItem(tl, item, Nothing)
            Next
        Finally
            tl.EndUpdate()
        End Try
    End Sub

    Private Shared Sub AddListItem(tl As TreeList, item As System.Windows.Forms.TreeListViewItem, parent As TreeListNode)
        Dim cells As New List(Of Object)
        For Each cell As System.Windows.Forms.ListViewItem.ListViewSubItem In item.SubItems
            cells.Add(cell.Text)
        Next
        While tl.Columns.Count < cells.Count
            tl.Columns.Add().Visible = True
        End While
        Dim node = tl.AppendNode(cells.ToArray(), parent)
        For Each child As System.Windows.Forms.TreeListViewItem In item.Items
            AddListItem(tl, child, node)
        Next
    End Sub
End Class
