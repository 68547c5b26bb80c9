' Builds a two-level layer tree in a TreeView from the project's layer tables, and keeps layer
' visibility in the database and in the CAD view in step with the tree's check boxes. LayerLoad
' and LayerLoad1 read the keyword table, add the class nodes under a root, then set each node's
' Tag and check state; IsLoad stays True for the whole fill so TreeLayer_AfterCheck ignores the
' check events it raises. Class nodes carry a paper id in Tag and leaf nodes carry their pen code
' plus 20, and the later steps read both. A user's check then goes through GetiFilter and
' GetLayerShow into prj_layer_set and on to CadObj layer filters, or through
' SetStyleCPTVisiableByPaper for names with no prj_layer_sub row. dbData and CadObj must be
' assigned before use, while the keyword and paper-type lookups go through g_Projectdb.
Imports CadLib
Imports SqlDB
Imports Func

Public Class LayerClass

    ''' <summary>
    ''' Database for tree, paper and layer-set queries and updates; LoadLayerAll assigns it, and
    ''' InitNode uses it without a null check, so it must be set before LayerLoad.
    ''' </summary>
    Public dbData As DbClass
    ''' <summary>
    ''' CAD document whose layer visibility, filters and repaint the check handler drives; it must
    ''' be set before the first user check.
    ''' </summary>
    Public CadObj As CadCore
    ''' <summary>
    ''' Shared statement text used by GetLayerShow, TreeLayer_AfterCheck and
    ''' SetStyleCPTVisiableByPaper; the other methods declare their own local sSql.
    ''' </summary>
    Private sSql As String = ""
    ''' <summary>
    ''' True while a tree is being filled, so the AfterCheck events raised by setting Checked during
    ''' loading write nothing and repaint nothing.
    ''' </summary>
    Private IsLoad As Boolean = False
    ''' <summary>
    ''' True while a class node's check is being copied to its children; nested handler calls then
    ''' skip the repaint.
    ''' </summary>
    Private IsLeveTow As Boolean = False
    ''' <summary>
    ''' True while the root's check is being copied down the tree; nested handler calls then skip
    ''' the repaint so it happens once.
    ''' </summary>
    Private IsLeveOne As Boolean = False
    ''' <summary>
    ''' Class name as key, keyword as item; used to append "(keyword)" to node texts.
    ''' </summary>
    Private keyword As Collection = Nothing
    ''' <summary>
    ''' Keyword as key, class name as item; GetNodeText uses it to recognise and strip the suffix
    ''' that keyword added.
    ''' </summary>
    Private keyword1 As Collection = Nothing

    ''' <summary>
    ''' Order matters: keywords first so node texts get their suffixes, nodes next, and InitLayer
    ''' last because it walks the nodes just added and restores their checks from prj_layer_set.
    ''' </summary>
    Public Sub LayerLoad(ByVal TreeLayer As TreeView, ByVal txtfloor As String)
        IsLoad = True
        LoadKeyWord()
        InitNode(TreeLayer)
        InitLayer(TreeLayer, txtfloor)
        IsLoad = False
    End Sub

    ''' <summary>
    ''' Same fill as LayerLoad, but class nodes end up unchecked and the root is left as added;
    ''' children still get their Tags and checks from AddCPTPenCode.
    ''' </summary>
    Public Sub LayerLoad1(ByVal TreeLayer As TreeView, ByVal txtfloor As String)
        IsLoad = True
        LoadKeyWord()
        InitNode(TreeLayer)
        InitLayer1(TreeLayer, txtfloor)
        IsLoad = False
    End Sub

    ''' <summary>
    ''' On a failed query or an empty table it returns early and leaves both collections as they
    ''' were (Nothing on a first call), so no suffixes are added. Collection.Add throws on a key it
    ''' already holds, so each classname and each keyword must be unique in the table.
    ''' </summary>
    Private Sub LoadKeyWord()
        Dim dsSet As DataSet = Nothing
        Dim sSql As String = "select keyword,classname from prj_layer_keyWord "
        g_Projectdb.SqlParameters.Clear()

        If g_Projectdb.QueryInterfacePara(sSql, dsSet, "") = False Then
            Exit Sub
        End If

        If dsSet Is Nothing OrElse dsSet.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        keyword = New Collection
        keyword1 = New Collection
        For i As Integer = 0 To dsSet.Tables(0).Rows.Count - 1
            ' Collection.Add takes the item first and then the key, so this maps classname to
            ' keyword and the next line maps keyword to classname.
            keyword.Add(dsSet.Tables(0).Rows(i).Item("keyword"), dsSet.Tables(0).Rows(i).Item("classname"))
            keyword1.Add(CStr(dsSet.Tables(0).Rows(i).Item("classname")), dsSet.Tables(0).Rows(i).Item("keyword"))
        Next
    End Sub

    ''' <summary>
    ''' After a floor copy (Btncopyfloor): takes the project database and reloads the layer keywords
    ''' (prj_layer_keyWord), which the copy may have extended, so the layer tree shows them.
    ''' </summary>
    Public Sub LoadLayerAll(ByVal db As DbClass)
        dbData = db
        LoadKeyWord()
    End Sub

    ''' <summary>
    ''' Lets the form tell whether a tree fill is under way.
    ''' </summary>
    Public Function GetIsLoad() As Boolean
        Return IsLoad
    End Function

    ''' <summary>
    ''' Rebuilds the tree under a single root from the rows of prj_layer with no parent, in id
    ''' order. A row named "X" whose keyword is "K" shows as "X(K)", but the raw name is passed to
    ''' AddSubNode so the child query still matches parentname. If the query fails, the old tree
    ''' stays as it was.
    ''' </summary>
    Private Sub InitNode(ByVal TreeLayer As TreeView)
        Dim dsSet As DataSet = Nothing
        dbData.SqlParameters.Clear()
        Dim sSql As String = "select  * from prj_layer where parentname is null  order by id"
        If dbData.QueryInterfacePara(sSql, dsSet, "查询图层信息") = False Then
            Exit Sub
        End If

        TreeLayer.Nodes.Clear()
        Dim PNode As TreeNode = TreeLayer.Nodes.Add("全部")

        Dim LNode As TreeNode
        Dim _classname As String
        For Each Row As DataRow In dsSet.Tables(0).Rows
            _classname = Row.Item("name")
            If keyword IsNot Nothing AndAlso keyword.Contains(_classname) Then
                _classname = _classname + "(" + CStr(keyword(_classname)) + ")"
            End If
            LNode = PNode.Nodes.Add(_classname)
            AddSubNode(LNode, Row.Item("name"))
        Next
        TreeLayer.Nodes(0).Expand()
    End Sub

    '***********************************************************/
    '*  函数功能: 让子类节点挂到主节点上
    '*  参数说明 ：
    '*    	PNode  主节点
    '*    	LayerName     主节点名称 作为查询子节点时的参数
    '*  函数返回: void
    '********************************************************************/
    Private Sub AddSubNode(ByRef PNode As TreeNode _
               , ByVal LayerName As String)

        ' Each child's Name holds the layername column, the key that AddCPTPenCode, GetiFilter and
        ' the check handler use for prj_layer_sub, prj_layer_set and prj_layer_fno, while its Text
        ' holds the display name.
        Dim CNode As TreeNode
        Dim dsSet As DataSet = Nothing
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(LayerName)
        Dim sSql As String

        sSql = "select name ,layername  from prj_layer where parentname=? order by id"
        If dbData.QueryInterfacePara(sSql, dsSet, "查询图层信息出错！") = False Then
            Exit Sub
        End If

        Dim _classname As String
        For i As Integer = 0 To dsSet.Tables(0).Rows.Count - 1
            _classname = dsSet.Tables(0).Rows(i).Item("name")
            If keyword IsNot Nothing AndAlso keyword.Contains(_classname) Then
                _classname = _classname + "(" + CStr(keyword(_classname)) + ")"
            End If
            CNode = PNode.Nodes.Add(_classname)
            CNode.Name = dsSet.Tables(0).Rows(i).Item("layername")
        Next

    End Sub

    ''' <summary>
    ''' Returns the id of the first prj_paper row of that paper type whose floor range covers
    ''' floornum, both ends inclusive (layerfrom 3 and layerto 5 match floor 4), or 0 when the query
    ''' fails or no row matches.
    ''' </summary>
    Private Function GetPaperId(ByVal papertype As Integer, ByVal floornum As Integer) As Integer
        Dim dset As DataSet = Nothing
        Dim sSql As String = "select id from prj_paper where pid=? and layerfrom<=? and layerto>=?"
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(papertype)
        dbData.SqlParameters.Add(floornum)
        dbData.SqlParameters.Add(floornum)
        If dbData.QueryInterfacePara(sSql, dset, "得柱图纸id出错！") = False Then
            Return 0
        Else
            If dset.Tables(0).Rows.Count = 0 Then
                dset.Dispose()
                dset = Nothing
                Return 0
            Else
                Dim paperid As Integer = dset.Tables(0).Rows(0).Item("id")
                dset.Dispose()
                dset = Nothing
                Return paperid
            End If
        End If
    End Function

    ''' <summary>
    ''' Undoes the suffix InitNode adds: for "X(K)" it drops the final ")", takes "K" after the last
    ''' "(", and since keyword1 holds "K" returns "X". Text not ending in ")", or whose bracketed
    ''' part is empty or not a known keyword, comes back unchanged. Replace removes every "(K)" in
    ''' the text, not only the last one.
    ''' </summary>
    Private Function GetNodeText(nodetxt As String) As String
        If nodetxt.Contains(")") = False Then
            Return nodetxt
        End If

        Dim _nodeText As String = nodetxt.Substring(nodetxt.Length - 1, 1)
        If Not _nodeText = ")" Then
            Return nodetxt
        End If

        _nodeText = nodetxt.Substring(0, nodetxt.Length - 1)

        ' With no "(" at all, LastIndexOf gives -1 and the whole string is taken.
        _nodeText = _nodeText.Substring(_nodeText.LastIndexOf(CChar("(")) + 1, _nodeText.Length - _nodeText.LastIndexOf(CChar("(")) - 1)
        If _nodeText = "" Then
            Return nodetxt
        End If

        If keyword1 IsNot Nothing AndAlso keyword1.Contains(_nodeText) Then
            Return nodetxt.Replace("(" + _nodeText + ")", "")
        Else
            Return nodetxt
        End If
    End Function

    ''' <summary>
    ''' Sets a Tag and a check on each class node and checks the root only if every class node ends
    ''' up checked.
    ''' </summary>
    Private Sub InitLayer(ByVal TreeLayer As TreeView, ByVal txtfloor As String)
        Dim floornum As Integer = PaperClass.Getlayerfrom(txtfloor)
        Dim LNode As TreeNode = TreeLayer.Nodes(0)
        Dim CNode As TreeNode = Nothing
        Dim bCheck As Boolean = True


        Dim paperid As Integer
        Dim dsSet As DataSet
        Dim sSql As String


        For Each CNode In LNode.Nodes
            ' Paper id from the paper type of the node's class name and the floor; 0 when either
            ' lookup finds nothing.
            paperid = GetPaperId(CalPapertypeId(GetNodeText(CNode.Text)), floornum)

            ' For the axis-grid node the check is the stored layershow for this paper and class
            ' name, and no stored row counts as shown. A failed query leaves the remaining nodes
            ' and the root check unset.
            If GetNodeText(CNode.Text) = "轴网" Then
                CNode.Tag = paperid
                dsSet = Nothing
                sSql = "select layershow from prj_layer_set where paperid = ? and layername =?"
                dbData.SqlParameters.Clear()
                dbData.SqlParameters.Add(paperid)
                dbData.SqlParameters.Add(GetNodeText(CNode.Text))
                If dbData.QueryInterfacePara(sSql, dsSet, "查询出错！") = False Then
                    Exit Sub
                End If

                If dsSet.Tables(0).Rows.Count = 0 Then
                    CNode.Checked = True
                Else
                    CNode.Checked = dsSet.Tables(0).Rows(0).Item("layershow")
                End If
            ElseIf GetNodeText(CNode.Text) = "辅助线" Or GetNodeText(CNode.Text) = "尺寸标注" Then
                ' Tag here comes from the paper type chosen in MainForm.ComboPaperType, while the
                ' layershow lookup below uses the paperid worked out from the class name.
                CNode.Tag = PaperClass.GetPaperId(MainForm.ComboPaperType.Text, txtfloor)
                dsSet = Nothing
                sSql = "select layershow from prj_layer_set where paperid = ? and layername =?"
                dbData.SqlParameters.Clear()
                dbData.SqlParameters.Add(paperid)
                dbData.SqlParameters.Add(GetNodeText(CNode.Text))
                If dbData.QueryInterfacePara(sSql, dsSet, "查询出错！") = False Then
                    Exit Sub
                End If

                If dsSet.Tables(0).Rows.Count = 0 Then
                    CNode.Checked = True
                Else
                    CNode.Checked = dsSet.Tables(0).Rows(0).Item("layershow")
                End If
            Else
                ' Tag must be set before AddCPTPenCode, which reads it as the paper id for its
                ' prj_layer_set lookup.
                CNode.Tag = paperid
                CNode.Checked = AddCPTPenCode(CNode)
            End If

            If Not CNode.Checked Then
                bCheck = False
            End If

        Next
        LNode.Checked = bCheck
    End Sub

    ''' <summary>
    ''' Gives class nodes the same Tags as InitLayer but unchecks them all; the root check is not
    ''' touched.
    ''' </summary>
    Private Sub InitLayer1(ByVal TreeLayer As TreeView, ByVal txtfloor As String)
        Dim floornum As Integer = PaperClass.Getlayerfrom(txtfloor)
        Dim LNode As TreeNode = TreeLayer.Nodes(0)
        Dim CNode As TreeNode = Nothing
        Dim bCheck As Boolean = True

        Dim paperid As Integer
        For Each CNode In LNode.Nodes
            paperid = GetPaperId(CalPapertypeId(GetNodeText(CNode.Text)), floornum)

            If GetNodeText(CNode.Text) = "轴网" Then
                CNode.Tag = paperid
                CNode.Checked = False
            ElseIf GetNodeText(CNode.Text) = "辅助线" Or GetNodeText(CNode.Text) = "尺寸标注" Then
                CNode.Tag = PaperClass.GetPaperId(MainForm.ComboPaperType.Text, txtfloor)
                CNode.Checked = False
            Else
                CNode.Tag = paperid
                ' Called for its effect on the children, chiefly their pen-code Tags that
                ' GetiFilter later needs; its result is discarded.
                AddCPTPenCode(CNode)
                CNode.Checked = False
            End If
        Next
    End Sub


    ''' <summary>
    ''' For each child: finds its pen code, then sets its check from the stored filter of the
    ''' parent's paper. Returns True only if no child it processes ends up unchecked.
    ''' </summary>
    Private Function AddCPTPenCode(ByRef Node As TreeNode) As Boolean
        If Node Is Nothing Then
            Return False
        End If

        Dim _bCheck As Boolean = True
        Dim sSql As String = ""

        Dim dsSet As DataSet = Nothing
        For i As Integer = 0 To Node.Nodes.Count - 1
            sSql = "select pencode  from prj_layer_sub where layername=? and name=? "
            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add(Node.Nodes(i).Name)
            dbData.SqlParameters.Add(GetNodeText(Node.Nodes(i).Text))
            If dbData.QueryInterfacePara(sSql, dsSet, "") = False Then
                Continue For
            End If
            If dsSet.Tables(0).Rows.Count = 0 Then
                Continue For
            End If
            ' Children store pen code + 20; every reader subtracts 20 to get the code back.
            Node.Nodes(i).Tag = CInt(dsSet.Tables(0).Rows(0).Item("pencode")) + 20

            sSql = "select layershow ,layerfilter from prj_layer_set where layername=? and paperid=?"
            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add(Node.Nodes(i).Name)

            ' The parent's Tag is the paper id its caller set beforehand.
            dbData.SqlParameters.Add(Node.Tag)
            If dbData.QueryInterfacePara(sSql, dsSet, "") = False Then
                Continue For
            End If

            If dsSet.Tables(0).Rows.Count = 0 Then
                Node.Nodes(i).Checked = True
            Else
                Dim penCodes() As Integer = Nothing
                ' A stored filter such as ",5-,7-" gives pen codes 5, 7 and 0; a child whose code
                ' is 7 is then unchecked, and one whose code is 9 stays checked.
                Dim strFilter As String = If(IsDBNull(dsSet.Tables(0).Rows(0).Item("layerfilter")), "", dsSet.Tables(0).Rows(0).Item("layerfilter"))
                ResolveFilter(strFilter, penCodes)

                If penCodes Is Nothing OrElse penCodes.Length = 0 Then
                    Node.Nodes(i).Checked = True
                Else
                    Dim j As Integer = 0
                    For j = 0 To penCodes.Length - 1
                        If penCodes(j) = CInt(Node.Nodes(i).Tag) - 20 Then
                            Node.Nodes(i).Checked = False
                            Exit For
                        End If
                    Next
                    ' Exit For leaves j below the length, so reaching the length means the child's
                    ' code was not in the filter.
                    If j >= penCodes.Length Then
                        Node.Nodes(i).Checked = True
                    End If
                End If
            End If

            ' Children skipped by Continue For keep their old check and do not affect the result.
            If Node.Nodes(i).Checked = False Then
                _bCheck = False
            End If
        Next

        Return _bCheck
    End Function

    ''' <summary>
    ''' Merges the current node's check into the filter stored for paperid and layername. It returns
    ''' the filtered codes as pairs in iFilters and appends the new filter text to sFilter. It
    ''' returns False when no row is stored, or when no codes are left to filter and the node is
    ''' checked.
    ''' </summary>
    Private Function GetiFilter(ByVal paperid As Integer, ByVal layername As String, ByVal Node As TreeNode, _
                     ByRef iFilters() As Integer, ByRef sFilter As String) As Boolean

        iFilters = Nothing
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(paperid)
        dbData.SqlParameters.Add(layername)
        Dim dsSet As DataSet = Nothing
        If dbData.QueryInterfacePara("select layerfilter from prj_layer_set where paperid = ? and layername =?" _
            , dsSet, "查询图层信息") = False Then
            Return False
        End If

        If dsSet.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Dim OldiFilters() As Integer = Nothing
        Dim iVisible As Integer
        Dim tempFilter As String = If(IsDBNull(dsSet.Tables(0).Rows(0).Item("layerfilter")), "", dsSet.Tables(0).Rows(0).Item("layerfilter"))

        tempFilter = tempFilter.Replace(",", "")
        Dim strs() As String = Nothing
        strs = tempFilter.Split("-"c)

        ' The loop stops at Length - 2 to drop the empty piece after the final "-"; a non-numeric
        ' piece leaves a 0, which later counts as an empty slot.
        If Not strs Is Nothing AndAlso Not strs(0) = "" Then
            For i As Integer = 0 To strs.Length - 2
                If OldiFilters Is Nothing Then
                    ReDim OldiFilters(0)
                Else
                    ReDim Preserve OldiFilters(OldiFilters.Length)
                End If
                If IsNumeric(strs(i)) Then
                    OldiFilters(OldiFilters.Length - 1) = CInt(strs(i))
                End If
            Next
        End If

        Dim baseline As Integer
        Dim lrevers As Integer
        ' A roof node, or one with empty text, covers two codes, its own and its own + 2; other
        ' nodes cover only their own code.
        If GetNodeText(Node.Text) = "屋面" Or GetNodeText(Node.Text) = "" Then
            baseline = CInt(Node.Tag) - 20
            If Node.Checked = False Then
                If Not OldiFilters Is Nothing Then
                    For i As Integer = 0 To OldiFilters.Length - 1
                        If OldiFilters(i) = baseline Or OldiFilters(i) = baseline + 2 Then
                            OldiFilters(i) = 0
                        End If
                    Next
                End If

                ' Example: code 10 unchecked with nothing stored gives 10 and 12, which become the
                ' pairs 10, 11 and 12, 13 below.
                If OldiFilters Is Nothing Then
                    ReDim OldiFilters(1)
                Else
                    ReDim Preserve OldiFilters(OldiFilters.Length + 1)
                End If

                OldiFilters(OldiFilters.Length - 2) = baseline
                OldiFilters(OldiFilters.Length - 1) = baseline + 2
            Else
                If Not OldiFilters Is Nothing Then
                    For i As Integer = 0 To OldiFilters.Length - 1
                        If OldiFilters(i) = baseline Or OldiFilters(i) = baseline + 2 Then
                            OldiFilters(i) = 0
                        End If
                    Next
                End If
            End If
        Else
            If Node.Checked = False Then
                ' Any earlier copy of the code is zeroed first so unchecking twice does not store
                ' it twice.
                lrevers = CInt(Node.Tag) - 20
                If Not OldiFilters Is Nothing Then
                    For i As Integer = 0 To OldiFilters.Length - 1
                        If OldiFilters(i) = lrevers Then
                            OldiFilters(i) = 0
                        End If
                    Next
                End If

                If OldiFilters Is Nothing Then
                    ReDim OldiFilters(0)
                Else
                    ReDim Preserve OldiFilters(OldiFilters.Length)
                End If

                OldiFilters(OldiFilters.Length - 1) = CInt(Node.Tag) - 20
            Else
                iVisible = CInt(Node.Tag) - 20
                If Not OldiFilters Is Nothing Then
                    For i As Integer = 0 To OldiFilters.Length - 1
                        If OldiFilters(i) = iVisible Then
                            OldiFilters(i) = 0
                        End If
                    Next
                End If
            End If
        End If

        ' Nothing here means no stored codes and a checked node, so the caller skips the database
        ' and CAD update.
        If OldiFilters Is Nothing Then
            Return False
        End If

        ' Stored ",5-,7-" with code 7 now unchecked gives [5, 0, 7]; zeros drop out, so iFilters
        ' is 5, 6, 7, 8 and sFilter becomes ",5-,7-".
        For i As Integer = 0 To OldiFilters.Length - 1

            If OldiFilters(i) = 0 Then
                Continue For
            End If
            If iFilters Is Nothing Then
                ReDim iFilters(1)
            Else
                ReDim Preserve iFilters(iFilters.Length + 1)
            End If
            iFilters(iFilters.Length - 2) = OldiFilters(i)
            iFilters(iFilters.Length - 1) = OldiFilters(i) + 1
            sFilter = sFilter + "," & CStr(OldiFilters(i)) + "-"
        Next
        Return True
    End Function

    '得到一个图层是否可见
    Private Function GetLayerShow(ByVal name As String _
                     , ByVal iFilters() As Integer) As Integer
        ' Returns 1 as soon as any pen code of the layer is missing from iFilters, or when
        ' iFilters is Nothing; returns 0 when every code is filtered, the query fails or the layer
        ' has no rows. Codes [7] against 5, 6, 7, 8 give 0.
        Dim dsSet As DataSet = Nothing

        sSql = "select pencode from prj_layer_sub where layername=?"
        dbData.SqlParameters.Clear()
        dbData.SqlParameters.Add(name)
        If dbData.QueryInterfacePara(sSql, dsSet, "查询图层信息") = False Then
            Return 0
        End If

        If dsSet.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        Dim pencode As Integer = 0
        For i As Integer = 0 To dsSet.Tables(0).Rows.Count - 1
            pencode = dsSet.Tables(0).Rows(i).Item("pencode")
            Dim j As Integer = 0
            If iFilters Is Nothing Then Return 1
            For j = 0 To iFilters.Length - 1
                If iFilters(j) = pencode Then
                    Exit For
                End If
            Next

            If j >= iFilters.Length Then
                Return 1
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' True when no prj_layer_sub row has this name, so the node is toggled as a whole by
    ''' SetStyleCPTVisiableByPaper; False when rows exist or the query fails.
    ''' </summary>
    Private Function IslayerStyle(ByVal layerName As String) As Boolean
        Dim dsSet As DataSet = Nothing
        Dim sSql As String = "select * from prj_layer_sub where name=?"

        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(layerName)
        If g_Projectdb.QueryInterfacePara(sSql, dsSet, "") = False Then
            Return False
        End If

        If dsSet.Tables(0).Rows.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Handles a user's check change; it does nothing while a tree is being filled.
    ''' </summary>
    Public Sub TreeLayer_AfterCheck(ByVal CurNode As TreeNode)
        If IsLoad Then
            Return
        End If

        If CurNode.Level = 0 Then
            IsLeveOne = True
            Dim ANode As TreeNode = Nothing
            Dim Bnode As TreeNode = Nothing
            For Each ANode In CurNode.Nodes
                ' These assignments re-enter this handler through the tree's AfterCheck event,
                ' which is how each layer below gets updated.
                ANode.Checked = CurNode.Checked
                For Each Bnode In ANode.Nodes
                    Bnode.Checked = ANode.Checked

                Next
            Next
            IsLeveOne = False
        ElseIf CurNode.Level = 1 Then
            ' A class node with no children is toggled as a whole, using its own Tag as the paper
            ' id.
            If CurNode.Nodes.Count = 0 Then
                If IslayerStyle(GetNodeText(CurNode.Text)) Then
                    SetStyleCPTVisiableByPaper(CurNode.Checked, CurNode.Tag, GetNodeText(CurNode.Text))
                End If
            Else
                IsLeveTow = True
                Dim Bnode As TreeNode = Nothing
                For Each Bnode In CurNode.Nodes
                    Bnode.Checked = CurNode.Checked

                Next
                IsLeveTow = False
            End If
        Else
            If IslayerStyle(GetNodeText(CurNode.Text)) Then
                SetStyleCPTVisiableByPaper(CurNode.Checked, CurNode.Parent.Tag, GetNodeText(CurNode.Text))
            Else
                Dim filter As String = ""
                Dim iFilters() As Integer = Nothing
                ' When GetiFilter returns False, nothing is written and nothing repainted.
                If Not GetiFilter(CurNode.Parent.Tag, CurNode.Name, CurNode, iFilters, filter) Then
                    Return
                End If

                Dim layershow As Integer = GetLayerShow(CurNode.Name, iFilters)

                dbData.SqlParameters.Clear()
                dbData.SqlParameters.Add(layershow)
                dbData.SqlParameters.Add(filter)
                dbData.SqlParameters.Add(CurNode.Parent.Tag)
                dbData.SqlParameters.Add(CurNode.Name)
                ' Stores the new visibility and filter so InitLayer and AddCPTPenCode restore this
                ' state on the next load.
                sSql = "update prj_layer_set set layershow=?, layerfilter=? where paperid = ? and layername =?"

                If dbData.ExecSQLPara(sSql, True, "图层处理", CommandType.Text) = False Then
                    Return
                End If

                'set new layer filter for the user choose.
                Dim dsSet As DataSet = Nothing

                dbData.SqlParameters.Clear()
                dbData.SqlParameters.Add(CurNode.Name)
                sSql = "select * from prj_layer_fno where name=?"
                If dbData.QueryInterfacePara(sSql, dsSet, "查询图层信息") = False Then
                    Return
                End If

                Dim LayerInfo As New GLayer
                Dim ly As DataRow
                Dim layerId As Integer
                For Each ly In dsSet.Tables(0).Rows
                    ' CAD layer ids combine paper id and fno: paper 12 with fno 3 gives 1200003.
                    layerId = CInt(CurNode.Parent.Tag) * 100000 + CInt(ly.Item("fno"))
                    LayerVisibleClass.SetLayerVisible(CadObj, layerId, iFilters, False)
                Next
            End If
        End If

        ' Inside a cascade only the outermost call repaints, once, after every node is updated.
        If IsLeveOne Or IsLeveTow Then
            Return
        End If
        CadObj.Repaint(1)
    End Sub

    ''' <summary>
    ''' Maps a class name to its paper-type pid; 0 when the query fails or nothing matches.
    ''' </summary>
    Private Function CalPapertypeId(ByVal classtypename As String) As Integer
        Dim dsSet As DataSet = Nothing
        Dim sSql As String = "select pid from prj_papertype_classname where Classtypename=?"
        g_Projectdb.SqlParameters.Clear()
        g_Projectdb.SqlParameters.Add(classtypename)
        If g_Projectdb.QueryInterfacePara(sSql, dsSet, "") = False Then
            Return 0
        End If
        If dsSet.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        Return dsSet.Tables(0).Rows(0).Item(0)
    End Function


    ''' <summary>
    ''' Reads the layershow stored under paper id -1; True when the query fails, no row exists or
    ''' the value is 1.
    ''' </summary>
    Private Function AxisVisiable(ByVal paperid As Integer) As Boolean
        Dim dsSet As DataSet = Nothing
        dbData.SqlParameters.Clear()
        If dbData.QueryInterfacePara("select layershow from prj_layer_set where paperid = -1" _
            , dsSet, "查询图层信息") = False Then
            Return True
        End If

        If dsSet.Tables(0).Rows.Count = 0 OrElse CInt(dsSet.Tables(0).Rows(0).Item(0)) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies one visibility to the named layer on paper types 0 to 3 of the floor that paperid
    ''' belongs to. The paperid argument is only used to find the floor, since the loop overwrites
    ''' it. Any failed query or update stops the remaining paper types.
    ''' </summary>
    Public Sub SetStyleCPTVisiableByPaper(ByVal IsVisible As Boolean, ByVal paperid As Integer, ByVal cptname As String)
        Dim floornum As Integer = PaperClass.Getlayerfrom(paperid)
        Dim layerInfo As New GLayer
        Dim ly As DataRow
        Dim layerId As Integer
        For i As Integer = 0 To 3
            paperid = PaperClass.GetPaperId(i, floornum)
            dbData.SqlParameters.Clear()
            dbData.SqlParameters.Add(paperid)
            dbData.SqlParameters.Add(cptname)
            Dim dsSet As DataSet = Nothing
            If dbData.QueryInterfacePara("select * from prj_layer_set where paperid = ? and layername =?" _
                , dsSet, "查询图层信息") = False Then
                Exit For
            End If

            If dsSet.Tables(0).Rows.Count = 0 Then
                Continue For
            Else
                dbData.SqlParameters.Clear()
                If IsVisible = True Then
                    dbData.SqlParameters.Add(1)
                Else
                    dbData.SqlParameters.Add(0)
                End If
                dbData.SqlParameters.Add(paperid)
                dbData.SqlParameters.Add(cptname)
                ' Clearing layerfilter alongside the on/off value means the whole layer is shown
                ' or hidden, with no pen codes held back.
                sSql = "update prj_layer_set set layershow  = ?, layerfilter='' where paperid = ? and layername =?"

                If dbData.ExecSQLPara(sSql, True, "图层处理", CommandType.Text) = False Then
                    Exit For
                End If

                dbData.SqlParameters.Clear()
                dbData.SqlParameters.Add(cptname)
                sSql = "select * from prj_layer_fno where name=?"
                If dbData.QueryInterfacePara(sSql, dsSet, "查询图层信息") = False Then
                    Exit For
                End If

                For Each ly In dsSet.Tables(0).Rows
                    layerId = paperid * 100000 + CInt(ly.Item("fno"))
                    ' Only layers that already exist in the CAD document are changed; the filter
                    ' is cleared there too, matching the database.
                    If CadObj.HaveLayer(layerId) Then
                        CadObj.GetLayerInfo(layerId, layerInfo)
                        layerInfo.Visiable = IsVisible
                        CadObj.SetLayerInfo(layerId, layerInfo)
                        CadObj.SetLayerFilter(layerId, Nothing, False)
                    End If
                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits a stored filter into pen codes. ",5-,7-" becomes "5-7-" and then 5, 7, 0; empty
    ''' pieces stay 0. An empty filter gives a single 0, not Nothing. Every non-empty piece must be
    ''' numeric for CInt.
    ''' </summary>
    Private Sub ResolveFilter(ByVal filter As String, ByRef pencodes() As Integer)
        pencodes = Nothing
        Dim strtemp As String = filter.Replace(",", "")
        Dim strs() As String = strtemp.Split("-"c)
        If strs Is Nothing OrElse strs.Length = 0 Then
            Return
        End If
        ReDim pencodes(strs.Length - 1)
        For i As Integer = 0 To strs.Length - 1
            If strs(i) = "" Then
                Continue For
            End If
            pencodes(i) = CInt(strs(i))
        Next
    End Sub

End Class
