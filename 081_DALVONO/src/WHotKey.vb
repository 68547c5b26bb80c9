''' <summary>
''' Turns single key presses on the main form into layer visibility toggles. SetMainForm must run
''' first: it loads the keyword table into keyed collections and hooks the form's KeyDown, which
''' maps a key to a name, a level and a paper type. When pnlAttribute's first panel is open, the
''' matching tree node's check is flipped and handed to the form's layer object. Otherwise
''' KeyDownDid rewrites the layershow and layerfilter columns of prj_layer_set and pushes the result
''' to CAD layers numbered paper id times 100000 plus an fno from prj_layer_fno. A filter string
''' holds sub-layer pencodes as ",code-" pieces, for example ",3-,7-".
''' </summary>
Public Class WHotKey
    Dim mainForm As MainForm
    Dim cadObj As CadLib.CadCore

    Public g_db As SqlDB.DbClass
    ''' <summary>
    ''' Keyword list in table order, scanned by GetKeyValue; the three collections below hold each
    ''' row's class name, level and paper type, keyed by that same keyword.
    ''' </summary>
    Private keyWord As Collection
    Private keyNames As Collection
    Private keyLevels As Collection
    Private paperTypes As Collection
    Sub New()
    End Sub

    ''' <summary>
    ''' Must be called before any key is handled: the collections are filled before the handler is
    ''' attached, and KeyPreview lets the form see keys while a child control has focus. Each call
    ''' attaches HotKeyDown again, so after a second call every toggle would run twice.
    ''' </summary>
    Public Sub SetMainForm(ByRef mainForm As MainForm, ByRef cadObj As CadLib.CadCore, ByRef g_db As SqlDB.DbClass)
        Me.mainForm = mainForm
        Me.cadObj = cadObj

        Me.g_db = g_db
        GetKeyCol()
        mainForm.KeyPreview = True
        AddHandler mainForm.KeyDown, AddressOf HotKeyDown
    End Sub

    Private Sub HotKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim keyName As String = ""
        Dim keyLevel As Integer = 0
        Dim paperType As String = ""
        ' The key code, not a typed character (and without the modifiers, which Mono's KeyValue keeps). The A key
        ' gives "A" whether Shift is held or not, so stored keywords must be uppercase letters or digits to match.
        If GetKeyValue(Chr(e.KeyCode), keyName, keyLevel, paperType) = False Then
            Exit Sub
        End If
        ' Keys change layers only while the drawing panel holds focus, so typing into other
        ' controls leaves the layers alone.
        If mainForm.pnlDraw.Focused = True Then
            KeyDownDid(keyName, keyLevel, paperType)
        End If
    End Sub

    ''' <summary>
    ''' 根据层开始批量处理
    ''' </summary>
    ''' <param name="IsVisible"></param>
    ''' <param name="paperid"></param>
    ''' <param name="cptname"></param>
    ''' <remarks></remarks>
    Public Sub SetStyleCPTVisiableByPaper(ByVal IsVisible As Boolean, ByVal paperid As Integer, ByVal cptname As String)
        Dim sSQL As String = ""
        Dim layerfrom As Integer = Func.PaperClass.Getlayerfrom(paperid)
        Dim i As Integer = 0
        Dim cptstr As String
        Dim layer As CadLib.GLayer
        Dim data As DataRow
        Dim ds As DataSet
        Dim fNo As Integer
        Dim ret As Boolean
        Dim dr As DataSet
        Dim r As Integer

        For i = 0 To 3
            paperid = Func.PaperClass.GetPaperId(i, layerfrom)
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(paperid)
            g_db.SqlParameters.Add(cptname)
            ds = Nothing
            ret = g_db.QueryInterfacePara("select * from prj_layer_set where paperid = ? and layername =?", ds, "查询图层信息")
            If ret = False Then
                Exit Sub
            End If
            If ds.Tables(0).Rows.Count = 0 Then
                Continue For
            End If

            cptstr = ""
            ' 轴网 gets no pencode list, so hiding it stores an empty filter. For any other layer
            ' each pencode becomes a ",code-" piece: codes 3 and 7 give ",3-,7-".
            If cptname <> "轴网" Then
                dr = Nothing
                sSQL = "select pencode from prj_layer_sub where layername=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(cptname)
                ret = g_db.QueryInterfacePara(sSQL, dr, "查询图层信息")
                If ret = False Then
                    Exit Sub
                End If
                If dr.Tables(0).Rows.Count = 0 Then
                    Exit Sub
                End If
                For r = 0 To dr.Tables(0).Rows.Count - 1
                    cptstr = cptstr + "," & dr.Tables(0).Rows(r)(0) & "-"
                Next
            End If
            g_db.SqlParameters.Clear()
            ' Showing clears the filter. Hiding stores every pencode, which is the form GetFilter
            ' and UpdateLayerShow treat as all sub-layers filtered out.
            If IsVisible = True Then
                g_db.SqlParameters.Add(1)
                g_db.SqlParameters.Add("")
            Else
                g_db.SqlParameters.Add(0)
                g_db.SqlParameters.Add(cptstr)
            End If
            g_db.SqlParameters.Add(paperid)
            g_db.SqlParameters.Add(cptname)
            sSQL = "update prj_layer_set set layershow  = ?, layerfilter=? where paperid = ? and layername =?"

            ret = g_db.ExecSQLPara(sSQL, True, "图层处理", CommandType.Text)
            If ret = False Then
                Exit Sub
            End If

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(cptname)
            sSQL = "select * from prj_layer_fno where name=?"
            ret = g_db.QueryInterfacePara(sSQL, ds, "查询图层信息")
            If ret = False Then
                Exit Sub
            End If

            layer = New CadLib.GLayer
            For Each data In ds.Tables(0).Rows
                ' The paper id sits above five decimal digits: paper 12 with fno 5 gives 1200005.
                ' Paper ids above 21474 overflow Integer here. Numbers the CAD object does not
                ' have are skipped.
                fNo = paperid * 100000 + CInt(data.Item("fno"))
                If cadObj.HaveLayer(fNo) = True Then
                    cadObj.GetLayerInfo(fNo, layer)
                    layer.Visiable = IsVisible
                    cadObj.SetLayerInfo(fNo, layer)
                    ' The per-layer filter is cleared too, so a whole-layer toggle also drops any
                    ' sub-layer selection on the CAD side.
                    cadObj.SetLayerFilter(fNo, Nothing, False)
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Depth-first search for the first node whose text, with a keyword suffix removed by
    ''' GetNodeText, equals Str. The result comes back through treeNodes, which the caller passes as
    ''' Nothing. Children are searched before their parent, and each loop stops once treeNodes is
    ''' set.
    ''' </summary>
    Private Sub PrintNode(ByVal N As System.Windows.Forms.TreeNodeCollection, ByVal Str As String, ByRef treeNodes As TreeNode)
        Dim Node As System.Windows.Forms.TreeNode
        For Each Node In N
            If Node.Nodes.Count <> 0 Then
                Call PrintNode(Node.Nodes, Str, treeNodes)
            End If

            If GetNodeText(Node.Text) = Str Then
                treeNodes = Node
                Exit For
            End If

            If treeNodes IsNot Nothing Then
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Drops a trailing "(keyword)" when the bracketed text is a registered keyword, so "Wall(W)"
    ''' becomes "Wall" if W is a key of keyNames. Text without ")", not ending in ")", with empty
    ''' brackets or with an unknown keyword comes back unchanged.
    ''' </summary>
    Private Function GetNodeText(ByVal nodetxt As String) As String
        Dim str As String
        Dim tmpstr As String

        If nodetxt.Contains(")") = False Then
            Return nodetxt
        End If

        tmpstr = nodetxt.Substring(nodetxt.Length - 1, 1)

        If tmpstr = ")" Then
            str = nodetxt.Substring(0, nodetxt.Length - 1)
            str = str.Substring(str.LastIndexOf("("c) + 1, str.Length - str.LastIndexOf("("c) - 1)
            If str = "" Then
                Return nodetxt
            Else
                If keyNames.Contains(str) Then
                    Return nodetxt.Replace("(" & str & ")", "")
                Else

                    Return nodetxt
                End If
            End If
        Else
            Return nodetxt
        End If
    End Function
    ''' <summary>
    ''' Applies one hotkey. keyLevel 0 toggles every layer, 1 toggles one layer on the current
    ''' paper, and any other value toggles one sub-layer inside its parent layer. With
    ''' pnlAttribute's first panel open, none of that runs: the matching tree node is toggled
    ''' instead.
    ''' </summary>
    Private Sub KeyDownDid(ByVal Str As String, ByVal keyLevel As Integer, ByVal paperType As String)
        Dim paperid As Integer
        Dim curNode As System.Windows.Forms.TreeNode = Nothing
        ' These placeholders are replaced by the main form's own objects before the tree branch
        ' uses them.
        Dim LayerObj As LayerClass = New LayerClass
        Dim TreeLayer As TreeView = New TreeView
        Dim visiable As Boolean
        Dim filter As String
        Dim ds1, ds2, ds3 As DataSet
        Dim sSQL As String
        Dim iFilter() As Integer
        Dim i As Integer

        visiable = False
        If mainForm.pnlAttribute.Panel1Collapsed = True Then

            ' The current paper comes from the key's paper type and the floor shown in combofloor;
            ' the level-0 branch ignores it and walks every prj_layer_set row instead.
            paperid = Func.PaperClass.GetPaperId(paperType, mainForm.combofloor.Text)
            sSQL = ""
            ' All layers flip together: if every layer apart from 临时图层 is hidden, they are all
            ' shown, otherwise all are hidden.
            If keyLevel = 0 Then
                If IsAllNotVisitable() = True Then
                    visiable = True
                End If
                ds1 = Nothing
                sSQL = "select * from prj_layer_set where layername<>'临时图层'"
                g_db.SqlParameters.Clear()
                If g_db.QueryInterfacePara(sSQL, ds1, "查询图层信息") = False Then
                    Exit Sub
                End If

                For i = 0 To ds1.Tables(0).Rows.Count - 1
                    ' Columns 0 and 1 of each row go in as paper id and layer name, so each row
                    ' also updates the other papers of its layerfrom value.
                    SetStyleCPTVisiableByPaper(visiable, ds1.Tables(0).Rows(i)(0), ds1.Tables(0).Rows(i)(1))
                Next
            ElseIf keyLevel = 1 Then
                ds1 = Nothing
                sSQL = "select * from prj_layer_set where layername=? and paperid=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Str)
                g_db.SqlParameters.Add(paperid)
                If g_db.QueryInterfacePara(sSQL, ds1, "查询图层信息") = False Then
                    Exit Sub
                End If
                If ds1.Tables(0).Rows.Count = 0 Then
                    Exit Sub
                End If
                ' Column 2 is read as the layershow flag: a hidden layer (0) is shown, and any
                ' other value hides it.
                If CInt(ds1.Tables(0).Rows(0).Item(2)) = 0 Then
                    visiable = True
                End If
                SetStyleCPTVisiableByPaper(visiable, ds1.Tables(0).Rows(0)(0), ds1.Tables(0).Rows(0)(1))
            Else
                ' Sub-layer case: the prj_layer_sub row found by name gives the parent layer name
                ' in column 3 and this sub-layer's pencode in column 2.
                ds1 = Nothing
                sSQL = "select * from prj_layer_sub where name=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Str)
                If g_db.QueryInterfacePara(sSQL, ds1, "查询图层信息") = False Then
                    Exit Sub
                End If
                If ds1.Tables(0).Rows.Count = 0 Then
                    Exit Sub
                End If

                ds2 = Nothing
                sSQL = "select * from prj_layer_set where layername=? and paperid=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CStr(ds1.Tables(0).Rows(0).Item(3)))
                g_db.SqlParameters.Add(paperid)
                If g_db.QueryInterfacePara(sSQL, ds2, "查询图层信息") = False Then
                    Exit Sub
                End If
                If ds2.Tables(0).Rows.Count = 0 Then
                    Exit Sub
                End If
                iFilter = Nothing
                ' Column 3 of the parent's row is its stored filter string; a database null counts
                ' as no filter.
                filter = If(IsDBNull(ds2.Tables(0).Rows(0)(3)), "", ds2.Tables(0).Rows(0)(3))
                ' With the parent shown, the pencode is toggled in or out of the filter, and the
                ' parent is hidden if every pencode ends up filtered.
                If CInt(ds2.Tables(0).Rows(0).Item(2)) = 1 Then
                    GetFilter(ds1, ds2, filter, iFilter)
                    UpdateLayerShow(ds1, iFilter)
                Else
                    ' A hidden parent is shown with only this sub-layer visible: every other
                    ' pencode goes into the filter. Pencodes 3, 5 and 7 with this code 5 give
                    ' ",3-,7-" and iFilter {3,7}.
                    filter = ""
                    ds3 = Nothing
                    sSQL = "select pencode from prj_layer_sub where layername=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CStr(ds1.Tables(0).Rows(0).Item(3)))
                    If g_db.QueryInterfacePara(sSQL, ds3, "查询图层信息") = False Then
                        Exit Sub
                    End If
                    Dim j As Integer
                    For j = 0 To ds3.Tables(0).Rows.Count - 1
                        If CInt(ds3.Tables(0).Rows(j).Item(0)) <> CInt(ds1.Tables(0).Rows(0).Item(2)) Then
                            filter = filter & "," & ds3.Tables(0).Rows(j).Item(0) & "-"
                            If iFilter Is Nothing Then
                                ReDim iFilter(0)
                            Else
                                ReDim Preserve iFilter(UBound(iFilter) + 1)
                            End If
                            iFilter(UBound(iFilter) - 1 + 1) = ds3.Tables(0).Rows(j).Item(0)

                        End If
                    Next
                    ' The parent is marked shown on this paper only; the filter written below
                    ' keeps its other sub-layers hidden.
                    sSQL = "update prj_layer_set set layershow=1 where layername =? and paperid=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(CStr(ds1.Tables(0).Rows(0).Item(3)))
                    g_db.SqlParameters.Add(paperid)
                    If g_db.ExecSQLPara(sSQL, True, "图层处理", CommandType.Text) = False Then
                        Exit Sub
                    End If
                End If
                ' Both paths end by storing the filter string for this paper and applying the same
                ' codes to the CAD layers.
                sSQL = "update prj_layer_set set layerfilter=? where layername =? and paperid=?"

                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(filter)
                g_db.SqlParameters.Add(CStr(ds1.Tables(0).Rows(0).Item(3)))
                g_db.SqlParameters.Add(paperid)
                If g_db.ExecSQLPara(sSQL, True, "图层处理", CommandType.Text) = False Then
                    Exit Sub
                End If

                SetVisitable(ds1, ds2, iFilter)
            End If
            ' One redraw after the database and CAD layers are both updated.
            cadObj.Repaint(1)
        Else
            LayerObj = mainForm.LayerObj
            TreeLayer = mainForm.TreeLayer

            PrintNode(TreeLayer.Nodes, Str, curNode)
            If curNode Is Nothing Then
                Exit Sub
            End If

            ' The check is flipped here and the node is passed straight to
            ' LayerObj.TreeLayer_AfterCheck, which applies it.
            If curNode.Checked = True Then
                curNode.Checked = False
            Else
                curNode.Checked = True
            End If
            LayerObj.TreeLayer_AfterCheck(curNode)
        End If
    End Sub


    ''' <summary>
    ''' True when each prj_layer_set row other than 临时图层, on any paper, has layershow 0. Also True
    ''' when the query fails or the table is empty, so a level-0 key then tries to show everything.
    ''' Returns False at the first shown layer.
    ''' </summary>
    Private Function IsAllNotVisitable() As Boolean
        Dim ds As DataSet = Nothing
        Dim sSQL As String
        Dim row As DataRow
        Dim layername As String

        sSQL = "select * from prj_layer_set"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sSQL, ds, "查询图层信息") = False Then
            Return True
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            Return True
        End If

        For Each row In ds.Tables(0).Rows
            layername = row.Item("layername")
            If layername = "临时图层" Then
                Continue For
            End If
            If CInt(row.Item("layershow")) = 0 Then
                Continue For
            Else
                Return False
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' Sorts ascending in place by exchange: each pass swaps smaller later values into slot i, so
    ''' {7,3,5} becomes {3,7,5} and then {3,5,7}. reFilter receives the same array, so the caller's
    ''' array is sorted as well. Nothing and one-element arrays come back untouched.
    ''' </summary>
    Private Sub OrderFilter(ByVal filter() As Integer, ByRef reFilter() As Integer)
        Dim tmpNo As Integer
        If filter Is Nothing Then
            reFilter = filter
            Exit Sub
        End If
        If filter.Length < 2 Then
            reFilter = filter
            Exit Sub
        Else

            For i = 0 To filter.Length - 2
                For j = i To filter.Length - 1
                    If filter(i) > filter(j) Then
                        tmpNo = filter(i)
                        filter(i) = filter(j)
                        filter(j) = tmpNo
                    End If
                Next
            Next

            reFilter = filter

        End If
    End Sub
    ''' <summary>
    ''' Hides the parent layer when iFilter holds exactly its pencodes, meaning every sub-layer is
    ''' filtered out: pencodes {5,3} sort to {3,5} and match iFilter {3,5}. The update matches on
    ''' layer name alone, so the parent's row on every paper is set to 0. iFilter must not be
    ''' Nothing.
    ''' </summary>
    Private Sub UpdateLayerShow(ByVal ds1 As DataSet, ByVal iFilter() As Integer)
        Dim ds As DataSet = Nothing
        Dim sSQL As String
        Dim tmpValue As Boolean

        sSQL = ""
        sSQL = "select pencode from prj_layer_sub where layername=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CStr(ds1.Tables(0).Rows(0).Item(3)))
        If g_db.QueryInterfacePara(sSQL, ds, "查询图层信息") = False Then
            Exit Sub
        End If

        ' The lists are compared position by position, zero slots included. The queried
        ' pencodes are sorted first so they line up with iFilter.
        If iFilter.Length <> ds.Tables(0).Rows.Count Then
            Exit Sub
        End If
        Dim codes() As Integer
        ReDim codes(ds.Tables(0).Rows.Count - 1)
        For k As Integer = 0 To codes.Length - 1
            codes(k) = CInt(ds.Tables(0).Rows(k)(0))
        Next
        Call OrderFilter(codes, codes)
        tmpValue = True
        For i = 0 To iFilter.Length - 1
            If iFilter(i) <> codes(i) Then
                tmpValue = False
                Exit For
            End If
        Next
        If tmpValue = True Then
            sSQL = "update prj_layer_set set layershow=0 where layername =?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(CStr(ds1.Tables(0).Rows(0).Item(3)))
            If g_db.ExecSQLPara(sSQL, True, "图层处理", CommandType.Text) = False Then
                Exit Sub
            End If
        End If

    End Sub
    ''' <summary>
    ''' Turns the codes into pairs of code and code+1, skipping the zero slots GetFilter leaves:
    ''' {3,0,7} gives {3,4,7,8}. The pair list, or Nothing when no code remains, goes to every CAD
    ''' layer of the parent name on the paper in column 0 of ds2.
    ''' </summary>
    Private Sub SetVisitable(ByVal ds1 As DataSet, ByVal ds2 As DataSet, ByVal iFilter() As Integer)
        Dim ds As DataSet = Nothing
        Dim sSQL As String = ""
        Dim row As DataRow
        Dim layer As CadLib.GLayer
        Dim fno As Integer
        Dim filter() As Integer

        sSQL = ""
        sSQL = "select * from prj_layer_fno where name=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CStr(ds1.Tables(0).Rows(0).Item(3)))
        If g_db.QueryInterfacePara(sSQL, ds, "查询图层信息") = False Then
            Exit Sub
        End If

        layer = New CadLib.GLayer
        filter = Nothing
        ' With no codes the CAD layers are set with no filter.
        If iFilter Is Nothing Then
            iFilter = New Integer() {}
        End If
        For i = 0 To iFilter.Length - 1
            If iFilter(i) = 0 Then
                Continue For
            End If
            If filter Is Nothing Then
                ' The first pair needs two slots (0 to 1), and each later pair adds two more; the
                ' pair always fills the last two.
                ReDim filter(1)
            Else
                ReDim Preserve filter(UBound(filter) + 1 + 1)
            End If
            filter(UBound(filter) - 1) = iFilter(i)
            filter(UBound(filter)) = iFilter(i) + 1

        Next
        For Each row In ds.Tables(0).Rows
            fno = CInt(ds2.Tables(0).Rows(0).Item(0)) * 100000 + CInt(row.Item("fno"))
            Func.LayerVisibleClass.SetLayerVisible(cadObj, fno, filter, False)
        Next
    End Sub
    ''' <summary>
    ''' Toggles the sub-layer's pencode (ds1 column 2) in the stored filter and returns the new
    ''' string and its codes. An empty filter just becomes that one code. Otherwise ",3-,7-" is
    ''' parsed to {3,7}: adding 5 sorts to {3,5,7} and ",3-,5-,7-", while removing 3 leaves iFilter
    ''' {0,7} and filter ",7-". iFilter is appended to, so it arrives as Nothing from KeyDownDid.
    ''' </summary>
    Private Sub GetFilter(ByVal ds1 As DataSet, ByVal ds2 As DataSet, ByRef filter As String, ByRef iFilter() As Integer)
        Dim sfilter() As String
        Dim flag As Boolean
        Dim index As Integer

        If filter = "" Then
            filter = "," & ds1.Tables(0).Rows(0).Item(2) & "-"
            ReDim iFilter(0)
            iFilter(0) = ds1.Tables(0).Rows(0).Item(2)
            Exit Sub
        End If
        filter = filter.Replace(",", "")
        sfilter = Nothing
        ' Splitting "3-7-" gives {"3","7",""}; the trailing empty piece is why the loop stops at
        ' Length-2. A non-numeric piece still adds a slot, left at 0.
        sfilter = filter.Split("-"c)
        If sfilter Is Nothing = False Then
            If sfilter(0) = "" = False Then
                For i = 0 To sfilter.Length - 2
                    If iFilter Is Nothing Then
                        ReDim iFilter(0)
                    Else
                        ReDim Preserve iFilter(UBound(iFilter) + 1)
                    End If
                    If IsNumeric(sfilter(i)) = True Then
                        iFilter(UBound(iFilter) - 1 + 1) = CInt(sfilter(i))
                    End If
                Next
            End If
        End If
        flag = True
        For i = 0 To iFilter.Length - 1
            If iFilter(i) = CInt(ds1.Tables(0).Rows(0).Item(2)) Then
                flag = False
                index = i
                Exit For
            End If
        Next
        filter = ""
        If flag = True Then
            ReDim Preserve iFilter(UBound(iFilter) + 1)
            iFilter(UBound(iFilter) - 1 + 1) = ds1.Tables(0).Rows(0).Item(2)
            Call OrderFilter(iFilter, iFilter)
            For i = 0 To iFilter.Length - 1
                filter = filter & "," & iFilter(i) & "-"
            Next
        Else
            ' On removal the array keeps its length and the slot is zeroed; the rebuilt string
            ' skips zeros.
            iFilter(index) = 0
            filter = ""
            For i = 0 To iFilter.Length - 1
                If iFilter(i) <> 0 Then
                    filter = filter & "," & iFilter(i) & "-"
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Reloads the keyword table into fresh collections. Names, levels and paper types are keyed by
    ''' keyword, so a duplicate keyword makes Collection.Add throw. A failed query or empty table
    ''' leaves the collections empty, and then no key matches.
    ''' </summary>
    Private Sub GetKeyCol()
        keyWord = New Collection
        keyNames = New Collection
        keyLevels = New Collection
        paperTypes = New Collection

        Dim ds As DataSet = Nothing
        Dim sSQL As String = "select keyword,classname,keylevel,papertype from prj_layer_keyWord "
        Dim i As Integer

        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sSQL, ds, "") = False Then
            Exit Sub
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        For i = 0 To ds.Tables(0).Rows.Count - 1
            keyWord.Add(CStr(ds.Tables(0).Rows(i).Item("keyword")))
            keyNames.Add(CStr(ds.Tables(0).Rows(i).Item("classname")), CStr(ds.Tables(0).Rows(i).Item("keyword")))
            keyLevels.Add(CInt(ds.Tables(0).Rows(i).Item("keylevel")), CStr(ds.Tables(0).Rows(i).Item("keyword")))
            paperTypes.Add(CStr(ds.Tables(0).Rows(i).Item("papertype")), CStr(ds.Tables(0).Rows(i).Item("keyword")))
        Next


    End Sub
    ''' <summary>
    ''' Scans the keyword list from index 1, since Collection is 1-based, then reads that keyword's
    ''' name, level and paper type by key. A keyword with an empty class name counts as no match,
    ''' although the ByRef outputs have already been filled.
    ''' </summary>
    Private Function GetKeyValue(ByVal key As String, ByRef name As String, ByRef keyLevel As Integer, ByRef paperType As String) As Boolean
        Dim i As Integer
        Dim keyV As Boolean


        keyV = False
        For i = 1 To keyWord.Count
            If key = CStr(keyWord.Item(i)) Then
                keyV = True
                Exit For
            End If
        Next
        If keyV = False Then
            Return False
        End If



        name = keyNames.Item(key)
        keyLevel = keyLevels.Item(key)
        paperType = paperTypes.Item(key)

        If name = "" Then
            Return False
        End If

        Return True

    End Function
End Class
