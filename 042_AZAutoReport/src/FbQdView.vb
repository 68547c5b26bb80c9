' Turns calculation results (DataResluts records) into the grouped, numbered rows of a DevExpress
' TreeList report. init stores the target tree, the output list and three source collections.
' DataInsert must run next: it filters those sources into list and groups the kept records by
' fb_name in allCol. Each Add…Tree builder then sorts a group list and splits it into sections
' with GetFBFZ and into item groups with GetqdFZ. Addtree or AddAutoSortTree builds a temporary
' TreeList for each item group, and a matching Load…NodeLeve0 routine maps its cells into the
' report's columns, numbering rows as n for each "合计" row and n.i for the rows after it.
Imports System.Text.RegularExpressions
Imports PeltaTia.AZCommFun
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports GraphicsMathLib.ComponentMath

''' <summary>
''' Builders that take fbfxName read allCol, so DataInsert must have run before them. Every builder
''' clears treelist first, so only the latest layout is shown.
''' </summary>
Public Class FbQdView
    Inherits ViewClass
    ''' <summary>
    ''' Keys are fb_name and values are ArrayLists of DataResluts. Only DataInsert fills it. The
    ''' builders sort these lists in place (AddQHDSGCLTree a copy), and AddBKSWGCLTree also edits them, so
    ''' those changes last until DataInsert runs again.
    ''' </summary>
    Public allCol As New Collection
    ''' <summary>
    ''' The three source collections set by init. DataInsert reads them in this order, so list holds
    ''' the first collection's kept rows before those of the other two.
    ''' </summary>
    Dim qdkResultCol As New Collection
    Dim sgqdkResultCol As New Collection
    Dim unionQdkResultCol As New Collection

    Public Sub New(frm As IChaKanFrom)
        MyBase.New(frm)
    End Sub

    ''' <summary>
    ''' list is stored as the caller's own ArrayList object, so DataInsert's Clear and Add calls
    ''' change what the caller sees.
    ''' </summary>
    Public Sub init(treelist As TreeList, ByRef list As ArrayList, qdkResultcol As Collection, sgqdkResultCol As Collection, unionQdkResultCol As Collection)
        Me.treelist = treelist
        Me.list = list
        Me.qdkResultCol = qdkResultcol
        Me.sgqdkResultCol = sgqdkResultCol
        Me.unionQdkResultCol = unionQdkResultCol

        ' Keys "1" to "5" mark the cptclass values whose records AddCol holds back for merging in
        ' CombingGrid when iscombine is True.
        GridCptClass.Add("1", "1")
        GridCptClass.Add("2", "2")
        GridCptClass.Add("3", "3")
        GridCptClass.Add("4", "4")
        GridCptClass.Add("5", "5")

    End Sub

    ''' <summary>
    ''' Rebuilds list and allCol from scratch on every call. Only the first source uses the caller's
    ''' nebn and iscombine. The other two always keep negative results and are never combined, while
    ''' ZeroBn and floorbn apply to all three.
    ''' </summary>
    Public Sub DataInsert(nebn As Boolean, ZeroBn As Boolean, floorbn As Boolean, iscombine As Boolean)
        list.Clear()
        allCol.Clear()
        AddCol(qdkResultCol, nebn, ZeroBn, floorbn, iscombine)
        AddCol(sgqdkResultCol, True, ZeroBn, floorbn, False)
        AddCol(unionQdkResultCol, True, ZeroBn, floorbn, False)
    End Sub

    ''' <summary>
    ''' Filters one source collection into list and allCol. When iscombine is True, records whose
    ''' cptclass is a GridCptClass key go instead into per-class buckets of gridcol, which
    ''' CombingGrid merges after the loop.
    ''' </summary>
    Private Sub AddCol(col As Collection, nebn As Boolean, ZeroBn As Boolean, floorbn As Boolean, iscombine As Boolean)

        Dim gridcol As New Collection
        Dim data As DataResluts
        For Each data In col
            ' With floorbn, a record must pass both IsInFloor and IsInCptClass; failing either
            ' drops it.
            If floorbn Then
                Dim bn = IsInFloor(data)
                If bn = False Then Continue For
                bn = IsInCptClass(data)
                If bn = False Then Continue For
            End If

            ' Drops negatives unless nebn is True, and near-zero values unless ZeroBn is True.
            ' Example: -0.0003 is dropped by the first test when nebn is False, and by the second
            ' when nebn is True but ZeroBn is False. 0.0004 is dropped only when ZeroBn is False.
            If (data.result < 0 And nebn = False) Or (Math.Abs(data.result) < 0.0005 And ZeroBn = False) Then
                Continue For
            End If

            ' Bucketed records skip both list and AddAllCol here. CombingGrid later adds them,
            ' merged or not, to list only, so allCol never holds them.
            If iscombine Then
                If GridCptClass.Contains(data.cptclass) Then
                    If gridcol.Contains(data.cptclass) Then
                        CType(gridcol(data.cptclass), ArrayList).Add(data)
                    Else
                        Dim arr As New ArrayList
                        arr.Add(data)
                        gridcol.Add(arr, data.cptclass)
                    End If
                    Continue For
                End If
            End If
            list.Add(data)
            AddAllCol(data)
        Next

        ' Merging runs only once the whole source has been bucketed, because records of one class
        ' may appear anywhere in col.
        If iscombine Then
            CombingGrid(gridcol)
        End If
    End Sub

    ''' <summary>
    ''' Groups by fb_name, with each key holding an ArrayList in arrival order. Keys of a
    ''' VisualBasic Collection are compared case-insensitively, so names differing only in case
    ''' share one list.
    ''' </summary>
    Private Sub AddAllCol(data As DataResluts)
        If allCol.Contains(data.fb_name) Then
            CType(allCol(data.fb_name), ArrayList).Add(data)
        Else
            Dim arr As New ArrayList
            arr.Add(data)
            allCol.Add(arr, data.fb_name)
        End If

    End Sub

    ''' <summary>
    ''' Each bucket is sorted with GridReverserClass, then runs of neighbouring records equal on
    ''' qd_no, value, floorfrom, Gj_name, remark, TQD and pfid collapse into their first record.
    ''' Results are summed, and formulas are stacked one line per member as
    ''' "QD&lt;Gj_name&gt;(&lt;GetGirdMS text&gt;)=&lt;formula&gt;". Only neighbours are compared,
    ''' so equal records split apart by the sort stay separate.
    ''' </summary>
    Private Sub CombingGrid(gridCol As Collection)
        If gridCol Is Nothing OrElse gridCol.Count = 0 Then Return
        Dim reverser As New GridReverserClass
        Dim arr As ArrayList
        Dim data1 As New DataResluts
        Dim data2 As DataResluts
        Dim formula As String
        Dim result As Double
        Dim position As String
        Dim num As Integer
        ' gridCol is read by index from 1, as Collection items are.
        For k = 1 To gridCol.Count
            arr = gridCol(k)
            arr.Sort(reverser)
            data1 = CType(arr(0), DataResluts)
            formula = data1.formula
            result = data1.result
            position = data1.position
            num = 1
            ' A bucket of one is emitted unchanged, since the inner loop below needs at least two
            ' entries.
            If arr.Count = 1 Then
                list.Add(data1)
                Continue For
            End If
            ' Worked case: sorted A, B, C with A and B matching. At i = 1, B joins: result = A+B,
            ' formula has two lines, num = 2. At i = 2, C differs, so A is emitted with the merged
            ' values and C starts a new run. i is also the last index and num = 1, so C is emitted
            ' as it is.
            For i = 1 To arr.Count - 1
                data2 = CType(arr(i), DataResluts)
                If data1.qd_no = data2.qd_no And
                    data1.value = data2.value And
                    data1.floorfrom = data2.floorfrom And
                    data1.Gj_name = data2.Gj_name And
                    data1.remark = data2.remark And
                    data1.TQD = data2.TQD And data1.pfid = data2.pfid Then
                    result += data2.result

                    ' Only members after the first can change position; the run keeps its first
                    ' record's position unless a later matching member has fid equal to pfid.
                    If data2.fid = data2.pfid Then
                        position = data2.position
                    End If

                    ' On the first match, the run's formula is rebuilt with labelled lines for
                    ' both records. Later matches only append their own line.
                    If num = 1 Then
                        Dim ms1 = GetGirdMS(data1.Gj_id)
                        Dim ms2 = GetGirdMS(data2.Gj_id)
                        formula = "QD" + data1.Gj_name + "(" + ms1 + ")=" + data1.formula +
                            vbCrLf + "QD" + data2.Gj_name + "(" + ms2 + ")=" + data2.formula
                    Else
                        Dim ms = GetGirdMS(data2.Gj_id)
                        formula += vbCrLf + "QD" + data2.Gj_name + "(" + ms + ")=" + data2.formula
                    End If

                    num += 1
                Else
                    ' A run of one is emitted untouched. A longer run first gets the accumulated
                    ' formula, result and position written into data1.
                    If num = 1 Then
                        list.Add(data1)
                    Else
                        data1.formula = formula
                        data1.result = result
                        data1.position = position
                        list.Add(data1)
                    End If

                    data1 = data2
                    formula = data1.formula
                    result = data1.result
                    position = data1.position
                    num = 1
                End If
                ' The last index always flushes the current run, whether it was just started or
                ' extended in this pass.
                If i = arr.Count - 1 Then
                    If num = 1 Then
                        list.Add(data1)
                    Else
                        data1.formula = formula
                        data1.result = result
                        data1.position = position
                        list.Add(data1)
                    End If
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' 添加分部清单表到treeGrid第1、2列
    ''' </summary>
    Public Sub AddFbQdTree(grouplist As ArrayList, tzbn As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean)
        ' Clears the tree before the empty check, so a Nothing or empty grouplist leaves an empty
        ' tree. grouplist is sorted in place with FbQddeReverserClass before it is grouped, so the
        ' caller's list order changes.
        treelist.Nodes.Clear()
        If grouplist Is Nothing OrElse grouplist.Count = 0 Then Return

        Dim reverser As New FbQddeReverserClass
        grouplist.Sort(reverser)

        ' qdx1, qdx2, qdx3 and gridClassCol are created once and passed to every Addtree call of
        ' this build, so whatever Addtree keeps in them carries over across item groups and
        ' sections.
        Dim qdx1 As New Collection()
        Dim qdx2 As New Collection()
        Dim qdx3 As New Collection()

        Dim gridClassCol As New Collection
        Dim k As Integer = 0
        Dim fbgjList As ArrayList
        ' Each True return of GetFBFZ yields one section list. Its first record's fb_name becomes
        ' column 1 of a new top-level node, with the other cells empty.
        While GetFBFZ(grouplist, k, fbgjList)
            Dim fbrow As String() = {"", CType(fbgjList(0), DataResluts).fb_name, "", "", "", "", ""}
            Dim fbnode As TreeListNode = treelist.Nodes.Add(fbrow)
            Dim m As Integer = 0

            ' fbLevel starts at 0 for each section and is passed ByRef to an Integer parameter. VB
            ' converts it on the way in and writes the new count back after each call, so
            ' numbering continues across item groups within a section and restarts in the next
            ' section.
            Dim fbLevel As String = 0
            Dim copyGCQDlist As ArrayList
            While GetqdFZ(fbgjList, m, copyGCQDlist)
                If copyGCQDlist Is Nothing OrElse copyGCQDlist.Count = 0 Then Continue While
                QDOrderArraylist(copyGCQDlist)
                ' Addtree fills tlorTlNode with a temporary tree for this item group.
                ' LoadNodeLeve0 ignores a Nothing result.
                Dim tlorTlNode As DevExpress.XtraTreeList.TreeList = Nothing
                Addtree(copyGCQDlist, tzbn, tlorTlNode, qdx1, qdx2, qdx3, CType(fbgjList(0), DataResluts).fb_name, "", isbmcp, gridClassCol, isdwhs, isContainRemark)

                LoadNodeLeve0(tlorTlNode, fbnode, fbLevel)
            End While

        End While
    End Sub
    ''' <summary>
    ''' 两层嵌套添加节点
    ''' </summary>
    Private Sub LoadNodeLeve0(temptreelist As TreeList, ByRef Pranode As TreeListNode, ByRef qdxh As Integer)
        ' Copies the temporary tree's top-level rows under Pranode in seven columns, renumbering
        ' column 0, and copies their children recursively through LoadNode. Example with qdxh = 0:
        ' rows 合计, a, b, 合计, c become 1, 1.1, 1.2, 2, 2.1; a detail row before any 合计 gets 0.1.
        If temptreelist Is Nothing Then Exit Sub
        Dim i As Integer = 0
        For n = 0 To temptreelist.Nodes.Count - 1
            Dim Node1 As TreeListNode = temptreelist.Nodes(n)
            Dim row(6) As String
            row(0) = Node1(0).ToString
            row(1) = Node1(1).ToString.Replace(vbCrLf, vbCrLf)
            row(2) = Node1(2).ToString
            ' Column 3 is the quantity and goes through CTDbl before being stored as text.
            row(3) = CTDbl(Node1(3))
            row(4) = Node1(4).ToString
            row(5) = Node1(5).ToString
            row(6) = Node1(6).ToString
            If row(0) = "合计" Then
                qdxh += 1
                i = 0
                row(0) = qdxh.ToString
            Else
                i += 1
                row(0) = qdxh.ToString + "." + i.ToString
            End If
            Dim node As TreeListNode = Pranode.Nodes.Add(row)
            Me.treelist.Columns(0).Width = 60

            ' Tag holds column 5's text here, whereas the other loaders tag the quantity.
            node.Tag = row(5)

            LoadNode(Node1, node)
        Next
    End Sub
    ''' <summary>
    ''' 循环添加节点
    ''' </summary>
    Private Sub LoadNode(ByRef Node As TreeListNode, ByRef reNode As TreeListNode)

        ' Recursively copies every child of Node under reNode, seven cells each, turning Nothing
        ' cells into empty strings. Children are added in index order, so sibling order and the
        ' full depth of the temporary tree are kept.
        If Node.Nodes.Count > 0 Then
            For j As Integer = 0 To Node.Nodes.Count - 1
                Dim Node1 As TreeListNode = Node.Nodes.Item(j)
                Dim row(6) As String
                Dim newNode As TreeListNode
                For i As Integer = 0 To 6
                    If Node1(i) IsNot Nothing Then
                        row(i) = Node1(i).ToString
                    Else
                        row(i) = ""
                    End If
                Next
                newNode = reNode.Nodes.Add(row)
                If Node1.Nodes.Count > 0 Then
                    LoadNode(Node1, newNode)
                End If
            Next
        Else
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' 添加家具工程量表到treeGrid第1、2列
    ''' </summary>
    Public Sub AddFurnitureDORLETORTree(grouplist As ArrayList, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean)
        ' Like AddFbQdTree but with no section node: every row goes straight to the root of
        ' treelist. fbLevel restarts at 0 for each section, so numbers repeat between sections.
        ' BeginInit/EndInit wrap the build, and the empty-input path calls EndInit before
        ' returning. isswl chooses QDOrderArraylistSWL over QDOrderArraylist for ordering each
        ' item group.
        treelist.BeginInit()
        treelist.Nodes.Clear()
        If grouplist Is Nothing OrElse grouplist.Count = 0 Then treelist.EndInit() : Return
        Dim reverser As New DORLETORReverserClass
        grouplist.Sort(reverser)

        Dim copyGCQDlist As New ArrayList
        Dim qdx1 As New Collection()
        Dim qdx2 As New Collection()
        Dim qdx3 As New Collection()

        Dim k As Integer = 0
        Dim fbgjList As ArrayList
        While GetFBFZ(grouplist, k, fbgjList)

            Dim fbLevel As String = 0
            Dim i As Integer = 0
            While GetqdFZ(fbgjList, i, copyGCQDlist)
                If copyGCQDlist Is Nothing OrElse copyGCQDlist.Count = 0 Then Continue While

                If isswl Then
                    QDOrderArraylistSWL(copyGCQDlist)
                Else
                    QDOrderArraylist(copyGCQDlist)
                End If

                Dim tlorTlNode As DevExpress.XtraTreeList.TreeList = Nothing
                ' In this layout, Addtree gets an empty section name and Nothing for gridClassCol.
                Addtree(copyGCQDlist, tzbn, tlorTlNode, qdx1, qdx2, qdx3, "", "", isbmcp, Nothing, isdwhs, isContainRemark)
                LoadFurnitureDORLETORNodeLeve0(tlorTlNode, Me.treelist, fbLevel)
            End While

        End While
        treelist.EndInit()
        treelist.Focus()
    End Sub
    ''' <summary>
    ''' 添加部颁工程量表到treeGrid第1、2列
    ''' </summary>
    Public Sub AddDORLETORTree(dicUnitPrice As Dictionary(Of String, Double), dicCalcMode As Dictionary(Of String, DataResluts), fbfxName() As String, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean)
        ' Builds the 14-column priced report from allCol for the sections named in fbfxName, in
        ' that order. Names absent from allCol, or with empty lists, are skipped. Each section
        ' list is sorted in place inside allCol with DORLETORReverserClass.
        ' m_dicDataResultKeyIsFBNameAndXmbh is cleared on every call, before the empty checks.
        treelist.BeginInit()
        treelist.Nodes.Clear()
        m_dicDataResultKeyIsFBNameAndXmbh.Clear()
        If fbfxName Is Nothing OrElse fbfxName.Length = 0 Then Return
        If allCol Is Nothing OrElse allCol.Count = 0 Then Return
        For k = 0 To fbfxName.Length - 1
            Dim grouplist As ArrayList = Nothing
            If allCol.Contains(fbfxName(k)) Then
                grouplist = allCol(fbfxName(k))
            Else
                Continue For
            End If
            If grouplist Is Nothing OrElse grouplist.Count = 0 Then Continue For
            Dim reverser As New DORLETORReverserClass
            grouplist.Sort(reverser)

            Dim copyGCQDlist As New ArrayList
            ' These collections are new for each named section, so anything Addtree keeps in them
            ' does not carry from one fbfxName entry to the next.
            Dim qdx1 As New Collection()
            Dim qdx2 As New Collection()
            Dim qdx3 As New Collection()

            Dim gridClassCol As New Collection
            Dim n As Integer = 0
            Dim fbgjList As ArrayList
            While GetFBFZ(grouplist, n, fbgjList)
                Dim fbrow As String() = {"", CType(fbgjList(0), DataResluts).fb_name, "", "", "", "", "", "", "", "", "", "", ""}
                ' One header node per GetFBFZ group, with the section name in column 1; the item
                ' rows below are added as its children.
                Dim fbnode As TreeListNode = treelist.Nodes.Add(fbrow)
                Dim m As Integer = 0

                Dim fbLevel As String = 0
                Dim qdgjList As ArrayList
                While GetqdFZ(fbgjList, m, qdgjList)
                    If qdgjList Is Nothing OrElse qdgjList.Count = 0 Then Continue While
                    If isswl Then
                        QDOrderArraylistSWL(qdgjList)
                    Else
                        QDOrderArraylist(qdgjList)
                    End If
                    Dim tlorTlNode As DevExpress.XtraTreeList.TreeList = Nothing
                    Addtree(qdgjList, tzbn, tlorTlNode, qdx1, qdx2, qdx3, CType(fbgjList(0), DataResluts).fb_name, "", isbmcp, gridClassCol, isdwhs, isContainRemark)
                    ' dicUnitPrice and dicCalcMode are passed down so each row can be priced and
                    ' given its calculation-mode cells.
                    LoadDORLETORNodeLeve0(dicUnitPrice, dicCalcMode, tlorTlNode, fbnode, fbLevel)
                End While
            End While
        Next
        treelist.EndInit()
        treelist.Focus()
    End Sub
    ''' <summary>
    ''' 按施工定额排序
    ''' </summary>
    Public Sub AddBKSWGCLTree(dicUnitPrice As Dictionary(Of String, Double), dicCalcMode As Dictionary(Of String, DataResluts), fbfxName() As String, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean, proName As String, isZero As Boolean)
        ' Same flow as the priced AddDORLETORTree. When proName is set to something other than
        ' "无", each section's records are first filtered by singleName. Rows are then built by
        ' AddAutoSortTree and LoadBKSWGCLNodeLeve0, and treelist is refreshed after EndInit.
        treelist.BeginInit()
        treelist.Nodes.Clear()
        m_dicDataResultKeyIsFBNameAndXmbh.Clear()
        If fbfxName Is Nothing OrElse fbfxName.Length = 0 Then Return
        If allCol Is Nothing OrElse allCol.Count = 0 Then Return
        For k = 0 To fbfxName.Length - 1
            Dim grouplist As ArrayList = Nothing
            If allCol.Contains(fbfxName(k)) Then
                grouplist = allCol(fbfxName(k))
            Else
                Continue For
            End If
            If grouplist Is Nothing OrElse grouplist.Count = 0 Then Continue For
            '添加基坑功能
            Dim grouplist1 As New ArrayList
            ' The loop walks this shallow copy so records can be removed from grouplist without
            ' disturbing the enumeration.
            grouplist1 = grouplist.Clone
            '处理如果是基坑支护,并且与当前要计算的工程名称不一致的
            If Not String.IsNullOrEmpty(proName) AndAlso Not proName = "无" Then
                Dim gcmc = ""
                ' gcmc holds the project name as read through PubJssClass.GetPrjName.
                PubJssClass.GetPrjName(gcmc)
                For Each item As DataResluts In grouplist1
                    ' For the 基坑支护 section, when proName contains gcmc, this exits on the first
                    ' record, so the whole section is kept unchanged.
                    If fbfxName(k) = "基坑支护" AndAlso proName.Contains(gcmc) Then
                        Exit For
                    End If
                    ' For a Double, Nothing equals 0, so records with a zero result are left
                    ' alone.
                    If item.result = Nothing Then
                        Continue For
                    End If
                    ' Records whose singleName differs from proName are zeroed when isZero is True
                    ' and dropped otherwise. The zeroed item1 is written back at the index IndexOf
                    ' finds for the original record.
                    If item.singleName <> proName Then
                        If isZero Then
                            Dim item1 = item
                            item1.result = 0
                            ''把工程量改为0
                            grouplist(grouplist.IndexOf(item)) = item1
                        Else
                            grouplist.Remove(item)
                        End If
                    End If
                Next
            End If
            Dim reverser As New DORLETORReverserClass
            ' Sorting comes after filtering, so removed records never reach the grouping.
            grouplist.Sort(reverser)

            Dim copyGCQDlist As New ArrayList
            Dim qdx1 As New Collection()
            Dim qdx2 As New Collection()
            Dim qdx3 As New Collection()

            Dim gridClassCol As New Collection
            Dim n As Integer = 0
            Dim fbgjList As ArrayList
            While GetFBFZ(grouplist, n, fbgjList)
                Dim fbrow As String() = {"", CType(fbgjList(0), DataResluts).fb_name, "", "", "", "", "", "", "", "", "", "", ""}
                Dim fbnode As TreeListNode = treelist.Nodes.Add(fbrow)
                Dim m As Integer = 0

                Dim fbLevel As String = 0
                Dim qdgjList As ArrayList
                While GetqdFZ(fbgjList, m, qdgjList)
                    If qdgjList Is Nothing OrElse qdgjList.Count = 0 Then Continue While
                    If isswl Then
                        QDOrderArraylistSWL(qdgjList)
                    Else
                        QDOrderArraylist(qdgjList)
                    End If
                    Dim tlorTlNode As DevExpress.XtraTreeList.TreeList = Nothing
                    ' AddAutoSortTree gets False and Nothing for its last two arguments, whereas
                    ' the character-table builders pass True and lisCharacter.
                    AddAutoSortTree(qdgjList, tzbn, tlorTlNode, qdx1, qdx2, qdx3, CType(fbgjList(0), DataResluts).fb_name, "", isbmcp, gridClassCol, isdwhs, isContainRemark, False, Nothing)
                    LoadBKSWGCLNodeLeve0(dicUnitPrice, dicCalcMode, tlorTlNode, fbnode, fbLevel)
                End While
            End While
        Next
        treelist.EndInit()
        treelist.Refresh()
        treelist.Focus()
    End Sub
    ''' <summary>
    ''' 按特征表把备注字段的内容整理为键值对
    ''' </summary>
    ''' <param name="lisCharacter"></param>
    ''' <param name="tzTableName"></param>
    ''' <param name="elementData"></param>
    Private Sub ReplaceRemark(lisCharacter As List(Of String), tzTableName As String, ByRef elementData As DataResluts)
        ' Rewrites elementData.remark from "name∈value" fragments joined by "∑" into "name CRLF
        ' value CRLF" pairs, using the names and order listed for elementData.qd_no in table
        ' tzTableName. Example: remark "颜色∈红∑厚度∈20" with table rows (颜色, -, 1) and (材质, 木, 0)
        ' gives "颜色 CRLF 红 CRLF 材质 CRLF 木 CRLF". 厚度 is dropped because the table has no row for
        ' it. If the query fails or returns no rows, the remark becomes empty. An empty remark is
        ' returned unchanged.
        Dim lisZ As New Dictionary(Of String, String)
        Dim dicRemark As New Dictionary(Of String, String)
        Dim sql As String = ""
        Dim dt As DataSet = Nothing
        Dim str As String = ""
        If elementData.remark Is Nothing OrElse String.IsNullOrEmpty(elementData.remark) Then Return
        ' The first value for a name wins. Fragments that do not split into exactly two parts at
        ' "∈" are ignored.
        Dim arr() = elementData.remark.Split("∑")
        For i = 0 To arr.Length - 1
            If arr(i) Is Nothing OrElse String.IsNullOrEmpty(arr(i)) Then Continue For
            Dim arr1() = arr(i).Split("∈")

            If Not dicRemark.ContainsKey(arr1(0)) Then
                If arr1.Length = 2 Then
                    dicRemark.Add(arr1(0), arr1(1)) ''给字典表dicRemark赋值
                End If
            End If
        Next
        ' 楼层从 and 构件名称 default to the record's floorfrom and Gj_name, so table rows with those
        ' names can show them even when the remark lacks them.
        If Not dicRemark.ContainsKey("楼层从") Then
            dicRemark.Add("楼层从", elementData.floorfrom)
        End If
        If Not dicRemark.ContainsKey("构件名称") Then
            dicRemark.Add("构件名称", elementData.Gj_name)
        End If
        ' Single quotes in qd_no are doubled inside the quoted literal, and a Nothing qd_no
        ' becomes an empty string.
        sql = String.Format("select left_name,left_value,isUserDefine from {0} where qd_no = '{1}'", tzTableName, If(elementData.qd_no, "").Replace("'", "''"))
        ' Clears any parameters left on the shared g_db before this query, which uses none.
        g_db.SQLParameters.Clear()
        If g_db.QueryInterfacePara(sql, dt, "") AndAlso dt IsNot Nothing AndAlso dt.Tables.Count <> 0 Then
            For Each row As DataRow In dt.Tables(0).Rows
                ' isUserDefine = 1 means the value comes from the remark. A name the remark lacks
                ' gets Nothing from TryGetValue, which concatenates as empty text below. Other
                ' rows use left_value, or an empty value when it is DBNull. Only the first row for
                ' each left_name is kept.
                If row(2) = 1 Then '表示是右面的value文本框中为空则用自定义的，需要初始化
                    Dim str0 As String = ""
                    dicRemark.TryGetValue(row(0), str0)
                    If Not lisZ.ContainsKey(row(0)) Then lisZ.Add(row(0), str0)
                Else
                    If lisZ.ContainsKey(row(0)) Then ''消除重复的key值
                        Continue For
                    ElseIf row(1) Is Nothing OrElse IsDBNull(row(1)) Then '表示右边Value为空
                        lisZ.Add(row(0), "")
                    Else
                        lisZ.Add(row(0), row(1)) '表示内置的项目名称
                    End If
                End If
            Next
        End If
        ' Every pair ends in CRLF, so the result ends with one too, and a name with an empty value
        ' produces two CRLFs in a row.
        For Each pair In lisZ
            str += pair.Key + vbCrLf + pair.Value + vbCrLf
        Next
        elementData.remark = str
    End Sub
    ''' <summary>
    ''' Builds the character-table report. For each name in fbfxName it works on a shallow clone of
    ''' allCol's list, so the stored list keeps its order. It rewrites each record's remark with
    ''' ReplaceRemark against table "_备注", sorts with OrderDataRemark(dicCharacter), and builds rows
    ''' through AddAutoSortTree_QHDS and LoadQHDSGCLNodeLeve0.
    ''' </summary>
    Public Sub AddQHDSGCLTree(fbfxName() As String, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean, dicCharacter As Dictionary(Of String, Integer), lisCharacter As List(Of String))
        treelist.Nodes.Clear()
        m_dicDataResultKeyIsFBNameAndXmbh.Clear()
        If fbfxName Is Nothing OrElse fbfxName.Length = 0 Then Return
        If allCol Is Nothing OrElse allCol.Count = 0 Then Return
        For k = 0 To fbfxName.Length - 1
            Dim grouplist As ArrayList = Nothing
            If allCol.Contains(fbfxName(k)) Then
                grouplist = CType(allCol(fbfxName(k)), ArrayList).Clone
            Else
                Continue For
            End If
            For i = 0 To grouplist.Count - 1
                ' The element is passed ByRef, so VB writes the rewritten copy back into grouplist,
                ' a copy of the list in allCol, which keeps the "∈" remarks for the next call. This
                ' must happen before the sort, because OrderDataRemark sees the new remarks.
                ReplaceRemark(lisCharacter, "_备注", grouplist(i))
            Next
            If grouplist Is Nothing OrElse grouplist.Count = 0 Then Continue For
            Dim reverser As New OrderDataRemark(dicCharacter)
            grouplist.Sort(reverser)
            Dim copyGCQDlist As New ArrayList
            Dim qdx1 As New Collection()
            Dim qdx2 As New Collection()
            Dim qdx3 As New Collection()

            Dim gridClassCol As New Collection
            Dim m As Integer = 0
            Dim fbgjList As ArrayList
            While GetFBFZ(grouplist, m, fbgjList)
                ' The header row is sized to the tree's current column count. Only column 1 gets
                ' the section name; column 0 stays Nothing because the loop starts at 1.
                Dim fbrow(treelist.Columns.Count - 1) As String
                For j = 1 To fbrow.Length - 1
                    If j = 1 Then
                        fbrow(j) = CType(fbgjList(0), DataResluts).fb_name
                    Else
                        fbrow(j) = ""
                    End If
                Next
                Dim fbnode As TreeListNode = treelist.Nodes.Add(fbrow)
                Dim n As Integer = 0

                Dim fbLevel As String = 0
                Dim qdgjList As ArrayList
                While GetqdFZ(fbgjList, n, qdgjList)
                    If qdgjList Is Nothing OrElse qdgjList.Count = 0 Then Continue While
                    If isswl Then
                        QDOrderArraylistSWL(qdgjList)
                    Else
                        QDOrderArraylist(qdgjList)
                    End If
                    Dim tlorTlNode As DevExpress.XtraTreeList.TreeList = Nothing
                    ' Unlike the priced builders, this passes True and lisCharacter to the row
                    ' builder. The loader also gets Me.treelist, whose column captions decide
                    ' where each cell lands.
                    AddAutoSortTree_QHDS(qdgjList, tzbn, tlorTlNode, qdx1, qdx2, qdx3, CType(fbgjList(0), DataResluts).fb_name, "", isbmcp, gridClassCol, isdwhs, isContainRemark, True, lisCharacter)
                    LoadQHDSGCLNodeLeve0(tlorTlNode, Me.treelist, fbnode, fbLevel)
                End While
            End While
        Next
    End Sub
    ''' <summary>
    ''' Same flow as AddQHDSGCLTree, but with no remark rewriting and with allCol's own list sorted
    ''' in place by OrderDataRemark(dicCharacter). Rows come from AddAutoSortTree and
    ''' LoadSXJTGCLNodeLeve0.
    ''' </summary>
    Public Sub AddSXJTGCLTree(fbfxName() As String, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean, dicCharacter As Dictionary(Of String, Integer), lisCharacter As List(Of String))
        treelist.Nodes.Clear()
        m_dicDataResultKeyIsFBNameAndXmbh.Clear()
        If fbfxName Is Nothing OrElse fbfxName.Length = 0 Then Return
        If allCol Is Nothing OrElse allCol.Count = 0 Then Return
        For k = 0 To fbfxName.Length - 1
            Dim grouplist As ArrayList = Nothing
            If allCol.Contains(fbfxName(k)) Then
                grouplist = allCol(fbfxName(k))
            Else
                Continue For
            End If
            If grouplist Is Nothing OrElse grouplist.Count = 0 Then Continue For
            Dim reverser As New OrderDataRemark(dicCharacter)
            grouplist.Sort(reverser)
            Dim copyGCQDlist As New ArrayList
            Dim qdx1 As New Collection()
            Dim qdx2 As New Collection()
            Dim qdx3 As New Collection()

            Dim gridClassCol As New Collection
            Dim m As Integer = 0
            Dim fbgjList As ArrayList
            While GetFBFZ(grouplist, m, fbgjList)
                Dim fbrow(treelist.Columns.Count - 1) As String
                For j = 1 To fbrow.Length - 1
                    If j = 1 Then
                        fbrow(j) = CType(fbgjList(0), DataResluts).fb_name
                    Else
                        fbrow(j) = ""
                    End If
                Next
                Dim fbnode As TreeListNode = treelist.Nodes.Add(fbrow)
                Dim n As Integer = 0

                Dim fbLevel As String = 0
                Dim qdgjList As ArrayList
                While GetqdFZ(fbgjList, n, qdgjList)
                    If qdgjList Is Nothing OrElse qdgjList.Count = 0 Then Continue While
                    '处理多个空清单不排序问题
                    If isswl Then
                        QDOrderArraylistSWL(qdgjList)
                    Else
                        QDOrderArraylist(qdgjList)
                    End If
                    Dim tlorTlNode As DevExpress.XtraTreeList.TreeList = Nothing
                    AddAutoSortTree(qdgjList, tzbn, tlorTlNode, qdx1, qdx2, qdx3, CType(fbgjList(0), DataResluts).fb_name, "", isbmcp, gridClassCol, isdwhs, isContainRemark, True, lisCharacter)
                    LoadSXJTGCLNodeLeve0(tlorTlNode, Me.treelist, fbnode, fbLevel)
                End While
            End While
        Next
    End Sub
    ''' <summary>
    ''' Same flow as the priced AddDORLETORTree, but without price data. Rows go through the
    ''' ten-column LoadDORLETORNodeLeve0 overload, which leaves the last three cells blank.
    ''' </summary>
    Public Sub AddDORLETORTree(fbfxName() As String, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean)
        treelist.BeginInit()
        treelist.Nodes.Clear()
        m_dicDataResultKeyIsFBNameAndXmbh.Clear()
        If fbfxName Is Nothing OrElse fbfxName.Length = 0 Then Return
        If allCol Is Nothing OrElse allCol.Count = 0 Then Return
        For k = 0 To fbfxName.Length - 1
            Dim grouplist As ArrayList = Nothing
            If allCol.Contains(fbfxName(k)) Then
                grouplist = allCol(fbfxName(k))
            Else
                Continue For
            End If
            If grouplist Is Nothing OrElse grouplist.Count = 0 Then Continue For
            Dim reverser As New DORLETORReverserClass
            grouplist.Sort(reverser)

            Dim copyGCQDlist As New ArrayList
            Dim qdx1 As New Collection()
            Dim qdx2 As New Collection()
            Dim qdx3 As New Collection()

            Dim gridClassCol As New Collection
            Dim n As Integer = 0
            Dim fbgjList As ArrayList
            While GetFBFZ(grouplist, n, fbgjList)
                Dim fbrow As String() = {"", CType(fbgjList(0), DataResluts).fb_name, "", "", "", "", "", "", "", "", "", "", ""}
                Dim fbnode As TreeListNode = treelist.Nodes.Add(fbrow)
                Dim m As Integer = 0

                Dim fbLevel As String = 0
                Dim qdgjList As ArrayList
                While GetqdFZ(fbgjList, m, qdgjList)
                    If qdgjList Is Nothing OrElse qdgjList.Count = 0 Then Continue While
                    '处理多个空清单不排序问题
                    If isswl Then
                        QDOrderArraylistSWL(qdgjList)
                    Else
                        QDOrderArraylist(qdgjList)
                    End If
                    Dim tlorTlNode As DevExpress.XtraTreeList.TreeList = Nothing
                    Addtree(qdgjList, tzbn, tlorTlNode, qdx1, qdx2, qdx3, CType(fbgjList(0), DataResluts).fb_name, "", isbmcp, gridClassCol, isdwhs, isContainRemark)
                    LoadDORLETORNodeLeve0(tlorTlNode, fbnode, fbLevel)
                End While
            End While
        Next
        treelist.EndInit()
        treelist.Focus()
    End Sub


    ''' <summary>
    ''' Works on a caller-supplied grouplist rather than allCol, sorting it in place with
    ''' DORLETORReverserClass. It uses seven-cell section rows and builds item rows through the
    ''' ten-column loader.
    ''' </summary>
    Public Sub AddDORLETORTree(grouplist As ArrayList, tzbn As Boolean, isswl As Boolean, isbmcp As Boolean, isdwhs As Boolean, isContainRemark As Boolean)
        treelist.Nodes.Clear()
        If grouplist Is Nothing OrElse grouplist.Count = 0 Then Return
        Dim reverser As New DORLETORReverserClass
        grouplist.Sort(reverser)

        Dim copyGCQDlist As New ArrayList
        Dim qdx1 As New Collection()
        Dim qdx2 As New Collection()
        Dim qdx3 As New Collection()

        Dim gridClassCol As New Collection
        Dim n As Integer = 0
        Dim fbgjList As ArrayList
        While GetFBFZ(grouplist, n, fbgjList)
            Dim fbrow As String() = {"", CType(fbgjList(0), DataResluts).fb_name, "", "", "", "", ""}
            Dim fbnode As TreeListNode = treelist.Nodes.Add(fbrow)
            Dim m As Integer = 0

            Dim fbLevel As String = 0
            Dim qdgjList As ArrayList
            While GetqdFZ(fbgjList, m, qdgjList)
                If qdgjList Is Nothing OrElse qdgjList.Count = 0 Then Continue While

                If isswl Then
                    QDOrderArraylistSWL(qdgjList)
                Else
                    QDOrderArraylist(qdgjList)
                End If

                Dim tlorTlNode As DevExpress.XtraTreeList.TreeList = Nothing
                Addtree(qdgjList, tzbn, tlorTlNode, qdx1, qdx2, qdx3, CType(fbgjList(0), DataResluts).fb_name, "", isbmcp, gridClassCol, isdwhs, isContainRemark)
                LoadDORLETORNodeLeve0(tlorTlNode, fbnode, fbLevel)
            End While

        End While
    End Sub


    Private Sub LoadFurnitureDORLETORNodeLeve0(temptreelist As TreeList, ByRef tlOrtlNode As Object, ByRef qdxh As Integer)
        If temptreelist Is Nothing Then Exit Sub
        If temptreelist.Nodes.Count = 0 Then Return
        Dim i As Integer = 0

        Dim tl As DevExpress.XtraTreeList.TreeList = Nothing
        ' tl supplies the columns in both cases: the TreeList itself, or the node's owning
        ' TreeList.
        If TypeOf tlOrtlNode Is DevExpress.XtraTreeList.TreeList Then
            tl = CType(tlOrtlNode, DevExpress.XtraTreeList.TreeList)
        ElseIf TypeOf tlOrtlNode Is DevExpress.XtraTreeList.Nodes.TreeListNode Then
            tl = CType(tlOrtlNode, DevExpress.XtraTreeList.Nodes.TreeListNode).TreeList
        End If
        Dim colCount As Integer = tl.Columns.Count

        For n = 0 To temptreelist.Nodes.Count - 1
            Dim Node1 As TreeListNode = temptreelist.Nodes(n)

            Dim NodeSplits() As String = Node1(1).ToString.Split(vbCrLf)

            ' row has colCount + 1 slots; only the first colCount are filled and blanked below.
            Dim row(colCount) As String
            Dim tlColumnCaption As String = ""

            Dim rjs2 = ""
            ' Lines from index 2 onward are joined without separators, with "我" removed.
            If NodeSplits.Length > 0 Then
                For k = 2 To NodeSplits.Length - 1
                    rjs2 += NodeSplits(k).Replace("我", "")
                Next
            End If

            ' Removes runs of digits, one non-digit and more digits, plus one optional trailing
            ' non-digit. Example: "高=300x600m" becomes "高=". In "高=300x600∑宽=2", the optional
            ' character consumes the "∑", leaving "高=宽=2" as a single fragment. The named group is
            ' empty and plays no part in the match.
            Dim Reg1 = New Regex("(?<i1>)\d+\D{1}\d+\D{0,1}", RegexOptions.IgnoreCase)
            rjs2 = Reg1.Replace(rjs2, "")

            ' Split at "∑"; each fragment containing "=" is cut at its first "=" into a name and a
            ' value.
            Dim rjs2Splits() As String = rjs2.Split("∑")
            ' Caption tests run in this order, so a caption containing both 序号 and 项目 is treated
            ' as 序号.
            For k = 0 To tl.Columns.Count - 1
                tlColumnCaption = tl.Columns(k).GetTextCaption
                If tlColumnCaption.Contains("序号") Then
                    row(k) = Node1(0).ToString
                ElseIf tlColumnCaption.Contains("项目") OrElse
                    tlColumnCaption.Contains("分部") OrElse
                    tlColumnCaption.Contains("分项") OrElse
                    tlColumnCaption.Contains("分区") OrElse
                    tlColumnCaption.Contains("子目") Then
                    row(k) = NodeSplits(1).Replace("我", "")
                ElseIf tlColumnCaption.Contains("规格") OrElse tlColumnCaption.Contains("参照") Then
                    row(k) = NodeSplits(0).Replace("我", "")
                ElseIf tlColumnCaption.Contains("备注") Then
                    row(k) = Node1(2).ToString
                ElseIf tlColumnCaption.Contains("工程量") OrElse tlColumnCaption.Contains("分摊量") Then
                    row(k) = CTDbl(Node1(3))
                Else
                    ' Every matching fragment overwrites the cell, so the last fragment whose name
                    ' the caption contains wins.
                    If rjs2Splits IsNot Nothing AndAlso rjs2Splits.Length > 0 Then
                        For Each str1 In rjs2Splits
                            If Not str1.Contains("=") Then
                                Continue For
                            End If

                            Dim rjsLeft = str1.Substring(0, str1.IndexOf("="))
                            Dim rjsRight = str1.Substring(str1.IndexOf("=") + 1)
                            If tlColumnCaption.Contains(rjsLeft) Then
                                row(k) = rjsRight
                            End If
                        Next
                    End If
                End If
            Next

            ' Columns that nothing matched get empty strings.
            For k = 0 To tl.Columns.Count - 1
                If row(k) Is Nothing Then row(k) = ""
            Next

            ' Numbering always writes column 0, which holds the 序号 cell only when the first
            ' column's caption contains 序号. The result is qdxh for 合计 rows and qdxh.i for the
            ' rest.
            If row(0) = "合计" Then
                qdxh += 1
                i = 0
                row(0) = qdxh.ToString
            Else
                i += 1
                row(0) = qdxh.ToString + "." + i.ToString
            End If
            Dim node As TreeListNode = Nothing
            If TypeOf tlOrtlNode Is DevExpress.XtraTreeList.TreeList Then
                node = CType(tlOrtlNode, DevExpress.XtraTreeList.TreeList).Nodes.Add(row)
            ElseIf TypeOf tlOrtlNode Is DevExpress.XtraTreeList.Nodes.TreeListNode Then
                node = CType(tlOrtlNode, DevExpress.XtraTreeList.Nodes.TreeListNode).Nodes.Add(row)
            End If

            ' Tag gets the text of the first column whose caption contains 工程量 or 分摊量.
            For k = 0 To tl.Columns.Count - 1
                tlColumnCaption = tl.Columns(k).GetTextCaption
                If tlColumnCaption.Contains("工程量") OrElse tlColumnCaption.Contains("分摊量") Then
                    node.Tag = row(k)
                    Exit For
                End If
            Next

        Next
    End Sub

    Private Sub LoadDORLETORNodeLeve0(dicUnitPrice As Dictionary(Of String, Double), dicCalcMode As Dictionary(Of String, DataResluts), temptreelist As TreeList, ByRef praNode As TreeListNode, ByRef qdxh As Integer)
        If temptreelist Is Nothing Then Exit Sub
        If temptreelist.Nodes.Count = 0 Then Return
        Dim i As Integer = 0
        For n = 0 To temptreelist.Nodes.Count - 1
            Dim childNode As TreeListNode = temptreelist.Nodes(n)

            Dim NodeSplits() As String = childNode(1).ToString.Split(vbCrLf)

            Dim unitPrice As Double = 0
            Dim row(13) As String
            row(0) = childNode(0).ToString
            row(1) = NodeSplits(0).Replace("我", "")
            row(2) = NodeSplits(1).Replace("我", "")
            row(3) = childNode(2).ToString

            ' Lines from index 2 on are appended to cell 4. row(4) starts as Nothing, which VB's +
            ' treats as empty text.
            If NodeSplits.Length > 0 Then
                For k = 2 To NodeSplits.Length - 1
                    row(4) += NodeSplits(k).Replace(vbCrLf, "")
                Next
            End If
            row(5) = childNode(8)
            Dim dataCount = CTDbl(childNode(3))
            row(6) = dataCount
            ' The price key is column 1's text minus its last three characters when it is longer
            ' than three characters. Example: "abcdef" looks up "abc"; "abc" is used as it is.
            Dim strMJ = row(1)
            If strMJ.Count > 3 Then
                strMJ = strMJ.Substring(0, strMJ.Count - 3)
            End If
            If row(0) = "合计" Then
                qdxh += 1
                i = 0
                row(0) = qdxh.ToString
            Else
                i += 1
                row(0) = qdxh.ToString + "." + i.ToString
            End If
            ' An empty price dictionary leaves both price cells blank. A non-empty one without the
            ' key gives price 0 and amount 0. Example: quantity 12.5 at price 4 gives an amount of
            ' 50.
            If dicUnitPrice.Count = 0 Then
                row(7) = ""
                row(8) = ""
            Else
                If dicUnitPrice.ContainsKey(strMJ) Then
                    unitPrice = dicUnitPrice.Item(strMJ)
                End If
                row(7) = unitPrice
                row(8) = dataCount * unitPrice
            End If
            row(9) = ""
            row(10) = ""
            ' When dicCalcMode is not empty but lacks the key, cells 11 and 12 stay Nothing rather
            ' than empty strings.
            If dicCalcMode.Count = 0 Then
                row(11) = ""
                row(12) = ""
            Else
                If dicCalcMode.ContainsKey(strMJ) Then
                    Dim calcModeInfo As DataResluts = dicCalcMode.Item(strMJ)
                    row(11) = calcModeInfo.calcMode
                    row(12) = calcModeInfo.jjMode
                End If
            End If
            row(13) = ""
            Dim node As TreeListNode = praNode.Nodes.Add(row)
            ' Tag holds the quantity text from cell 6.
            node.Tag = row(6)
        Next
    End Sub
    ''按施工定额排序
    Private Sub LoadBKSWGCLNodeLeve0(dicUnitPrice As Dictionary(Of String, Double), dicCalcMode As Dictionary(Of String, DataResluts), temptreelist As TreeList, ByRef praNode As TreeListNode, ByRef qdxh As Integer)
        ' Same price and calculation-mode lookup as LoadDORLETORNodeLeve0, with a different
        ' layout. The remaining lines, without "我", go in cell 3, temporary cell 2 in cell 4, the
        ' quantity in cell 5, and cell 6 is blank. Temporary cell 8 is not used.
        If temptreelist Is Nothing Then Exit Sub
        If temptreelist.Nodes.Count = 0 Then Return
        Dim i As Integer = 0
        For n = 0 To temptreelist.Nodes.Count - 1
            Dim childNode As TreeListNode = temptreelist.Nodes(n)

            Dim NodeSplits() As String = childNode(1).ToString.Split(vbCrLf)

            Dim unitPrice As Double = 0
            Dim row(13) As String
            row(0) = childNode(0).ToString
            row(1) = NodeSplits(0).Replace("我", "")
            row(2) = NodeSplits(1).Replace("我", "")

            If NodeSplits.Length > 0 Then
                For k = 2 To NodeSplits.Length - 1
                    row(3) += NodeSplits(k).Replace(vbCrLf, "").Replace("我", "")
                Next
            End If
            row(4) = childNode(2).ToString
            Dim dataCount = CTDbl(childNode(3))
            row(5) = dataCount
            row(6) = ""
            Dim strMJ = row(1)
            If strMJ.Count > 3 Then
                strMJ = strMJ.Substring(0, strMJ.Count - 3)
            End If
            If row(0) = "合计" Then
                qdxh += 1
                i = 0
                row(0) = qdxh.ToString
            Else
                i += 1
                row(0) = qdxh.ToString + "." + i.ToString
            End If
            If dicUnitPrice.Count = 0 Then
                row(7) = ""
                row(8) = ""
            Else
                If dicUnitPrice.ContainsKey(strMJ) Then
                    unitPrice = dicUnitPrice.Item(strMJ)
                End If
                row(7) = unitPrice
                row(8) = dataCount * unitPrice
            End If
            row(9) = ""
            row(10) = ""
            If dicCalcMode.Count = 0 Then
                row(11) = ""
                row(12) = ""
            Else
                If dicCalcMode.ContainsKey(strMJ) Then
                    Dim calcModeInfo As DataResluts = dicCalcMode.Item(strMJ)
                    row(11) = calcModeInfo.calcMode
                    row(12) = calcModeInfo.jjMode
                End If
            End If
            row(13) = ""
            Dim node As TreeListNode = praNode.Nodes.Add(row)
            ' Tag holds the quantity, which this layout places in cell 5.
            node.Tag = row(5)
        Next
    End Sub

    Private Sub LoadQHDSGCLNodeLeve0(temptreelist As TreeList, tl As TreeList, ByRef praNode As TreeListNode, ByRef qdxh As Integer)
        If temptreelist Is Nothing Then Exit Sub
        If temptreelist.Nodes.Count = 0 Then Return
        Dim i As Integer = 0
        Dim colCount As Integer = tl.Columns.Count
        For n = 0 To temptreelist.Nodes.Count - 1
            Dim childNode As TreeListNode = temptreelist.Nodes(n)

            Dim NodeSplits() As String = childNode(1).ToString.Split(vbCrLf)
            Dim row(colCount - 1) As String
            Dim tlColumnCaption As String = ""

            Dim rjs2 = ""
            If NodeSplits.Length > 0 Then
                For k = 2 To NodeSplits.Length - 1
                    rjs2 += NodeSplits(k)
                Next
            End If

            Dim isContainRow1 As Boolean = False
            Dim keyValuePair As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' Cell 8 is read as "∑"-separated "name∈value" fragments. The first value for each
            ' name is kept, and a fragment without "∈" maps to an empty value. Only empty
            ' fragments are skipped, since an empty string never contains "=".
            If childNode(8) IsNot Nothing AndAlso Not String.IsNullOrEmpty(childNode(8).ToString) Then
                Dim rjsArr = childNode(8).ToString.Split("∑")
                For Each str1 As String In rjsArr
                    If String.IsNullOrEmpty(str1) AndAlso Not str1.Contains("=") Then
                        Continue For
                    End If
                    Dim rjsSplit = str1.Split("∈")
                    If keyValuePair.ContainsKey(rjsSplit(0)) Then
                        Continue For
                    End If
                    If rjsSplit.Length < 2 Then
                        keyValuePair.Add(rjsSplit(0), "")
                    Else
                        keyValuePair.Add(rjsSplit(0), rjsSplit(1))
                    End If
                Next
            End If

            For k = 0 To tl.Columns.Count - 1
                tlColumnCaption = tl.Columns(k).GetTextCaption
                ' A 序号 column gets the temporary row's number here, and the pass below turns it
                ' into qdxh or qdxh.i.
                If tlColumnCaption.Replace("计算过程", "").Contains("序号") AndAlso Not isContainRow1 Then
                    row(k) = childNode(0).ToString
                ElseIf (tlColumnCaption.Replace("计算过程", "") = "项目") Then
                    row(k) = NodeSplits(1).Replace("我", "")
                ElseIf tlColumnCaption.Replace("计算过程", "").Contains("部位") OrElse tlColumnCaption.Replace("计算过程", "").Contains("分部") Then
                    row(k) = NodeSplits(0).Replace("我", "")
                ElseIf tlColumnCaption.Replace("计算过程", "").Contains("备注") Then
                    row(k) = childNode(2).ToString
                ElseIf tlColumnCaption.Replace("计算过程", "").Contains("工程量") Then
                    row(k) = CTDbl(childNode(3))
                ElseIf tlColumnCaption.Replace("计算过程", "").Contains("系数规格") Then
                    row(k) = rjs2.Replace(vbCrLf, "")
                ElseIf keyValuePair.ContainsKey(tlColumnCaption.Replace("计算过程", "")) Then
                    row(k) = keyValuePair.Item(tlColumnCaption.Replace("计算过程", ""))
                Else
                    row(k) = ""
                End If
            Next
            ' Only the first 序号 column is renumbered; when no caption contains 序号, qdxh and i stay
            ' unchanged for the whole call.
            For k = 0 To tl.Columns.Count - 1
                tlColumnCaption = tl.Columns(k).GetTextCaption
                If tlColumnCaption.Replace("计算过程", "").Contains("序号") AndAlso Not isContainRow1 Then
                    If row(k) = "合计" Then
                        qdxh += 1
                        i = 0
                        row(k) = qdxh.ToString
                    Else
                        i += 1
                        row(k) = qdxh.ToString + "." + i.ToString
                    End If
                    Exit For
                End If
            Next
            Dim node As TreeListNode = praNode.Nodes.Add(row)

            ' Tag is matched on the raw caption, so a 工程量 column whose caption also contains 计算过程
            ' still counts.
            For k = 0 To tl.Columns.Count - 1
                tlColumnCaption = tl.Columns(k).GetTextCaption
                If tlColumnCaption.Contains("工程量") Then
                    node.Tag = row(k)
                    Exit For
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' Same caption mapping, key/value parsing and numbering as LoadQHDSGCLNodeLeve0, with three
    ''' differences. An exact 单位 caption takes cell 2, there is no 备注 rule, and 系数规格 gets the
    ''' remaining lines with multiplier terms stripped and "我" removed.
    ''' </summary>
    Private Sub LoadSXJTGCLNodeLeve0(temptreelist As TreeList, tl As TreeList, ByRef praNode As TreeListNode, ByRef qdxh As Integer)
        If temptreelist Is Nothing Then Exit Sub
        If temptreelist.Nodes.Count = 0 Then Return
        Dim i As Integer = 0
        Dim colCount As Integer = tl.Columns.Count
        For n = 0 To temptreelist.Nodes.Count - 1
            Dim childNode As TreeListNode = temptreelist.Nodes(n)

            Dim NodeSplits() As String = childNode(1).ToString.Split(vbCrLf)
            Dim row(colCount - 1) As String
            Dim tlColumnCaption As String = ""

            Dim rjs2 = ""
            If NodeSplits.Length > 0 Then
                For k = 2 To NodeSplits.Length - 1
                    rjs2 += NodeSplits(k)
                Next
            End If

            ' Removes an X, x, * or × followed by digits, an optional non-digit and more digits.
            ' Example: "板A×1.25" becomes "板A" and "x12" is removed, but "×5" stays because two
            ' digit runs are needed.
            Dim Reg2 = New Regex("(?<i1>X|x|\*|×)\d+\D{0,1}\d+", RegexOptions.IgnoreCase)
            rjs2 = Reg2.Replace(rjs2, "")

            Dim isContainRow1 As Boolean = False
            Dim keyValuePair As Dictionary(Of String, String) = New Dictionary(Of String, String)
            If childNode(8) IsNot Nothing AndAlso Not String.IsNullOrEmpty(childNode(8).ToString) Then
                Dim rjsArr = childNode(8).ToString.Split("∑")
                For Each str1 As String In rjsArr
                    If String.IsNullOrEmpty(str1) AndAlso Not str1.Contains("=") Then
                        Continue For
                    End If
                    Dim rjsSplit = str1.Split("∈")
                    If keyValuePair.ContainsKey(rjsSplit(0)) Then
                        Continue For
                    End If
                    If rjsSplit.Length < 2 Then
                        keyValuePair.Add(rjsSplit(0), "")
                    Else
                        keyValuePair.Add(rjsSplit(0), rjsSplit(1))
                    End If
                Next
            End If

            For k = 0 To tl.Columns.Count - 1
                tlColumnCaption = tl.Columns(k).GetTextCaption
                If tlColumnCaption.Replace("计算过程", "").Contains("序号") AndAlso Not isContainRow1 Then
                    row(k) = childNode(0).ToString
                ElseIf (tlColumnCaption.Replace("计算过程", "") = "项目") Then
                    row(k) = NodeSplits(1).Replace("我", "")
                ElseIf tlColumnCaption.Replace("计算过程", "").Contains("部位") OrElse tlColumnCaption.Replace("计算过程", "").Contains("分部") Then
                    row(k) = NodeSplits(0).Replace("我", "")
                ElseIf tlColumnCaption.Replace("计算过程", "") = "单位" Then
                    row(k) = childNode(2).ToString
                ElseIf tlColumnCaption.Replace("计算过程", "").Contains("工程量") Then
                    row(k) = CTDbl(childNode(3))
                ElseIf tlColumnCaption.Replace("计算过程", "").Contains("系数规格") Then
                    ' Unlike LoadQHDSGCLNodeLeve0, the CRLFs between joined lines are kept here;
                    ' only "我" is removed.
                    row(k) = rjs2.Replace("我", "")
                ElseIf keyValuePair.ContainsKey(tlColumnCaption.Replace("计算过程", "")) Then
                    row(k) = keyValuePair.Item(tlColumnCaption.Replace("计算过程", ""))
                Else
                    row(k) = ""
                End If
            Next
            For k = 0 To tl.Columns.Count - 1
                tlColumnCaption = tl.Columns(k).GetTextCaption
                If tlColumnCaption.Replace("计算过程", "").Contains("序号") AndAlso Not isContainRow1 Then
                    If row(k) = "合计" Then
                        qdxh += 1
                        i = 0
                        row(k) = qdxh.ToString
                    Else
                        i += 1
                        row(k) = qdxh.ToString + "." + i.ToString
                    End If
                    Exit For
                End If
            Next
            Dim node As TreeListNode = praNode.Nodes.Add(row)

            For k = 0 To tl.Columns.Count - 1
                tlColumnCaption = tl.Columns(k).GetTextCaption
                If tlColumnCaption.Contains("工程量") Then
                    node.Tag = row(k)
                    Exit For
                End If
            Next

        Next

    End Sub

    Private Sub LoadDORLETORNodeLeve0(temptreelist As TreeList, ByRef praNode As TreeListNode, ByRef qdxh As Integer)
        If temptreelist Is Nothing Then Exit Sub
        If temptreelist.Nodes.Count = 0 Then Return
        Dim i As Integer = 0
        For n = 0 To temptreelist.Nodes.Count - 1
            Dim childNode As TreeListNode = temptreelist.Nodes(n)

            Dim NodeSplits() As String = childNode(1).ToString.Split(vbCrLf)

            Dim unitPrice As Double = CTDbl(childNode(10))
            Dim row(9) As String
            row(0) = childNode(0).ToString
            row(1) = NodeSplits(0).Replace("我", "")
            row(2) = NodeSplits(1).Replace("我", "")
            row(3) = childNode(2).ToString

            If NodeSplits.Length > 0 Then
                For k = 2 To NodeSplits.Length - 1
                    row(4) += NodeSplits(k).Replace("我", "").Replace(vbCrLf, "")
                Next
            End If

            row(5) = childNode(8)
            Dim dataCount = CTDbl(childNode(3))
            row(6) = dataCount
            If row(0) = "合计" Then
                qdxh += 1
                i = 0
                row(0) = qdxh.ToString
            Else
                i += 1
                row(0) = qdxh.ToString + "." + i.ToString
            End If
            row(7) = ""
            row(8) = ""
            row(9) = ""
            Dim node As TreeListNode = praNode.Nodes.Add(row)

            node.Tag = row(6)
        Next
    End Sub

End Class
