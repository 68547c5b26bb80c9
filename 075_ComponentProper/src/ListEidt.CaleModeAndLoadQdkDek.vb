' Part of the ListEidt form that reads lookup tables through g_db and fills two trees on demand
' plus a feature grid. The list library tree TreeViewQD goes trade (sys_qd_zyk), then division
' (sys_qd_fbk, matched by number prefix), then list items (sys_qdk). The quota tree TreeViewDE
' goes chapter, then sector, then item, then quota entries (sys_dek). Each loader gives its nodes
' a blank child so they show an expand marker, and the loader one level down replaces those
' children for a given node, keyed on that node's Name. Every query first clears
' g_db.SqlParameters, because the shared list is matched to the ? placeholders by position and
' leftover values would shift them.
Imports SolvoTixLib.WCommon
Imports SolvoTixLib.WAttibute
Imports SolvoTixLib.WRenderer
Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form

    Public Shared dw As String = ""
    ''' <summary>
    ''' Shared by every form instance and starts at 1. SetCheck sets it to 1 or 0 from the first
    ''' sys_qd_xmtz2 row, and leaves it unchanged when the query fails or returns no rows.
    ''' </summary>
    Public Shared islook As Integer = 1

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    '获取当前工程的算量模式
    Private Function GetProInfoCaleMode() As Integer
        ' Returns -1 both when the query fails and when prj_project is empty, so a caller sees the
        ' same value in both cases. Otherwise it returns the mode column of the first row only,
        ' converted with CInt.
        Dim strSql As String = "select mode from prj_project"
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strSql, ds, "查询当前工程算量模式出错！") Then
            GetProInfoCaleMode = -1
            Exit Function
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            Return -1
        End If

        Return CInt(ds.Tables(0).Rows(0)(0))
    End Function


    ''' <summary>
    ''' Returns True when the table has no rows or its first row has islook = 1. It returns False
    ''' when the query fails or that row holds any other value. Only the first row is read, and
    ''' islook changes only in the two cases that read that row.
    ''' </summary>
    Private Function SetCheck() As Boolean

        Dim ds As DataSet = Nothing
        Dim strQuery As String = "select * from sys_qd_xmtz2"
        g_db.SqlParameters.Clear()

        If Not g_db.QueryInterfacePara(strQuery, ds, "查询特征出错") Then
            Return False
        End If
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return True
        End If
        If CInt(ds.Tables(0).Rows(0)("islook")) = 1 Then
            ds.Dispose()
            ds = Nothing
            islook = 1
            Return True
        End If

        ds.Dispose()
        ds = Nothing
        islook = 0
        Return False
    End Function
    ''' <summary>
    ''' 设置界面为计算模式
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetCaleModeForm()
        ' Any value other than 1 leaves the form as designed. Nothing here restores panels, labels
        ' or buttons once this branch has changed them.
        If CalcModeFlag = 1 Then

            Me.SplitContainer2.Panel1Collapsed = True
            Me.SplitContainer3.Panel1Collapsed = True

            Me.BtnLoadQDMB.Text = "导入定额模板"
            Me.BtnOutQDMB.Text = "清空定额模板"

            Me.BtnInsertkbqd.Visible = False
            Me.BtnDelqd.Visible = False
            Me.ButCopy.Visible = False
            Me.Butquent.Visible = False

            Me.BtnMoveDownqd.Visible = False
            Me.BtnMoveUpqd.Visible = False

            Me.BtnCut.Visible = False
            Me.BtnPaste.Visible = False

            ' Guards RemoveAt(1), which throws when there is no second tab. A later call would
            ' remove whatever tab is second at that point.
            If Me.TabCtrde.TabCount < 2 Then
                Exit Sub
            End If
            Me.TabCtrde.TabPages.RemoveAt(1)
        End If

    End Sub
    Private Sub InsertCaleModeQd(ByVal fbId As Integer)
        ' The insert below runs only while this count is zero. A failed count query or one with no
        ' rows also inserts nothing.
        Dim strSelect As String = "SELECT COUNT(*) FROM pub_qdk WHERE pid=? and is_cs=?"


        Dim ds As New DataSet
        ' The same is_cs value goes into both the count and the insert, so they check and write
        ' the same rows.
        Dim iscs As Integer = GetIscs()
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fbId)
        g_db.SqlParameters.Add(iscs)
        If Not g_db.QueryInterfacePara(strSelect, ds, "查询公共清单出错！") Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        Dim num As Integer = CType(ds.Tables(0).Rows(0)(0), Integer)

        If num > 0 Then
            Exit Sub
        End If
        Call InsertPub_qdk(fbId, iscs, 1)
    End Sub

    '加载专业树
    Private Sub LoadZyk()
        Dim ZyTable As DataSet = Nothing

        Dim strQuery As String = Nothing
        Dim node As TreeNode = Nothing
        Dim i As Integer

        ZyTable = Nothing
        ' Clears the tree first, so the trade list is rebuilt from the table on each call rather
        ' than appended to.
        TreeViewQD.Nodes.Clear()

        '查询专业
        strQuery = "select zy_na ,zy_no from sys_qd_zyk "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strQuery, ZyTable, "")
        '加载专业节点
        node = Nothing
        For i = 0 To ZyTable.Tables(0).Rows.Count - 1
            node = New TreeNode(CType(ZyTable.Tables(0).Rows(i)("zy_na"), String))
            node.Name = CType(ZyTable.Tables(0).Rows(i)("zy_no"), String)
            Me.TreeViewQD.Nodes.Add(node)
            ' The empty child makes the trade node show an expand marker before its divisions
            ' exist. LoadFbk replaces it only when it finds divisions.
            node.Nodes.Add("")
        Next
        ZyTable.Dispose()
        ZyTable = Nothing
    End Sub


    '加载清单库
    Private Sub LoadFbk(ByVal zyNode As TreeNode)
        Dim FBTable As DataSet = Nothing

        Dim strQuery As String = Nothing
        Dim strfb_name As String = Nothing
        Dim node As TreeNode = Nothing
        Dim i As Integer
        Dim strZyno As String
        Dim strfbno As String


        FBTable = Nothing

        '加载清单
        strZyno = zyNode.Name

        ' Confirms the trade number exists. If it does not, the node keeps its blank child and
        ' nothing is loaded.
        strQuery = "select zy_no from sys_qd_zyk where zy_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(strZyno)
        g_db.QueryInterfacePara(strQuery, FBTable, "")
        If FBTable.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        strZyno = CType(FBTable.Tables(0).Rows(0)(0), String)

        strQuery = "select fb_na,fb_no from sys_qd_fbk  where fb_no like ?"
        g_db.SqlParameters.Clear()
        ' Divisions belong to a trade by number prefix. With zy_no "01", the pattern "01%" matches
        ' fb_no values such as "0101" and "0102".
        g_db.SqlParameters.Add(strZyno & "%")
        g_db.QueryInterfacePara(strQuery, FBTable, "")
        ' Exits before Clear, so a trade with no divisions keeps its blank child.
        If FBTable.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        zyNode.Nodes.Clear()
        ' Order matters here. LoadQdk1 clears the node's children itself when it finds items, so
        ' it must run before the loop below. If it ran after, it would wipe the division nodes
        ' just added. Direct items therefore appear above the divisions.
        If FBTable.Tables(0).Select("fb_na IS NULL").Length > 0 Then
            Call LoadQdk1(zyNode)
        End If

        node = Nothing
        '加载单位工程中清单
        For i = 0 To FBTable.Tables(0).Rows.Count - 1
            ' A division with no name means the trade's items go straight under the trade node;
            ' LoadQdk1 filled those by zy_no before this loop, so such rows add no node here.
            If Not (Convert.IsDBNull(FBTable.Tables(0).Rows(i)("fb_na"))) Then
                node = New TreeNode(CType(FBTable.Tables(0).Rows(i)("fb_na"), String))
                node.Name = CType(FBTable.Tables(0).Rows(i)("fb_no"), String)
                zyNode.Nodes.Add(node)
                node.Nodes.Add("")
            End If
        Next
        FBTable.Dispose()
        FBTable = Nothing

    End Sub

    '加载清单库
    '加载分部节点下的清单库数据
    Private Sub LoadQdk(ByVal fbNode As TreeNode)
        Dim fbTable As DataSet = Nothing

        Dim strQuery As String = Nothing
        Dim strfb_name As String = Nothing
        Dim strfbno As String
        Dim strfbid As String

        fbTable = Nothing

        '查询分部no
        strfbid = fbNode.Name

        ' Checks that the division number exists before reading its items. An unknown number
        ' leaves the node and its blank child untouched.
        strQuery = "select fb_no from sys_qd_fbk where fb_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(strfbid)
        g_db.QueryInterfacePara(strQuery, fbTable, "")
        If fbTable.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        strfbno = CType(fbTable.Tables(0).Rows(0)(0), String)


        strQuery = "select * from sys_qdk where fb_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(strfbno)
        g_db.QueryInterfacePara(strQuery, fbTable, "")
        ' With no items the method exits before Clear, so the blank child stays under the
        ' division.
        If fbTable.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        fbNode.Nodes.Clear()
        Try

            Dim node As TreeNode = Nothing

            Dim i As Integer
            Dim strNa As String
            Dim strNo As String
            Dim strid As Integer
            Dim onqdna_Fh As String
            Dim onqdno_Fh As String
            Dim onQDDe As DataSet
            Dim DeNum As String
            Dim strunit As String
            Dim lind As Integer
            Dim Strqdno As String
            Dim strqdna As String

            ' When WELSAVIOLockClass.MyCheck is true, rows with islock = 1 take their shown number
            ' and name from GetSys_qdkReCord rather than from this row. When it is false, every
            ' row shows its own values and islock is not read.
            If WELSAVIOLockClass.MyCheck Then
                For i = 0 To fbTable.Tables(0).Rows.Count - 1
                    strNo = CType(fbTable.Tables(0).Rows(i)("qd_no"), String)
                    strNa = CType(fbTable.Tables(0).Rows(i)("qd_na"), String)
                    strid = CType(fbTable.Tables(0).Rows(i)("qd_id"), Integer)

                    strunit = CType(fbTable.Tables(0).Rows(i)("dw"), String)
                    onqdno_Fh = strNo
                    onqdna_Fh = strNa
                    If CType(fbTable.Tables(0).Rows(i)("islock"), Integer) = 1 Then
                        onQDDe = Nothing
                        Call GetSys_qdkReCord(strid, onQDDe)
                        ' A locked row whose lookup leaves onQDDe as Nothing is skipped and gets
                        ' no node.
                        If onQDDe Is Nothing Then
                            Continue For
                        End If
                        onqdno_Fh = CType(onQDDe.Tables(0).Rows(0)("qd_no"), String)
                        onqdna_Fh = CType(onQDDe.Tables(0).Rows(0)("qd_na"), String)
                    End If
                    ' The text is number, name and unit joined by two spaces each. For example
                    ' "A1", "Earthwork" and "m3" give "A1  Earthwork  m3".
                    node = New TreeNode(onqdno_Fh & "  " & onqdna_Fh & "  " & strunit)
                    ' The Tag holds this row's own qd_id even when the text came from the
                    ' looked-up record.
                    node.Tag = CType(fbTable.Tables(0).Rows(i)("qd_id"), Integer)
                    fbNode.Nodes.Add(node)
                Next
            Else
                For lind = 0 To fbTable.Tables(0).Rows.Count - 1

                    Strqdno = CType(fbTable.Tables(0).Rows(lind)("qd_no"), String)
                    strqdna = CType(fbTable.Tables(0).Rows(lind)("qd_na"), String)

                    strunit = CType(fbTable.Tables(0).Rows(lind)("dw"), String)

                    onqdno_Fh = Strqdno
                    onqdna_Fh = strqdna
                    node = New TreeNode(onqdno_Fh & "  " & onqdna_Fh & "  " & strunit)
                    node.Tag = CType(fbTable.Tables(0).Rows(lind)("qd_id"), Integer)
                    fbNode.Nodes.Add(node)
                Next
            End If


        Finally

        End Try

        fbTable.Dispose()
        fbTable = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same display and lock rules as LoadQdk, but selects sys_qdk rows by zy_no, using
    ''' the node's Name directly with no existence check. LoadFbk passes it a trade node, for items
    ''' that sit under no named division.
    ''' </summary>
    Private Sub LoadQdk1(ByVal fbnode As TreeNode)
        Dim fbTable As DataSet = Nothing
        Dim strQuery As String = Nothing
        Dim strfb_name As String = Nothing
        Dim strfbno As String
        fbTable = Nothing
        Dim strfbid As String
        strfbid = fbnode.Name
        strQuery = "select * from sys_qdk where zy_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(strfbid)
        g_db.QueryInterfacePara(strQuery, fbTable, "")
        If fbTable.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ' Clears only after rows were found. A trade with no direct items therefore keeps whatever
        ' children it already had.
        fbnode.Nodes.Clear()
        Try
            Dim node As TreeNode = Nothing
            Dim i As Integer
            Dim strNa As String
            Dim strNo As String
            Dim strid As Integer
            Dim onqdna_Fh As String
            Dim onqdno_Fh As String
            Dim onQDDe As DataSet
            Dim DeNum As String
            Dim strunit As String
            Dim lind As Integer
            Dim Strqdno As String
            Dim strqdna As String
            If WELSAVIOLockClass.MyCheck Then
                For i = 0 To fbTable.Tables(0).Rows.Count - 1
                    strNo = CType(fbTable.Tables(0).Rows(i)("qd_no"), String)
                    strNa = CType(fbTable.Tables(0).Rows(i)("qd_na"), String)
                    strid = CType(fbTable.Tables(0).Rows(i)("qd_id"), Integer)
                    strunit = CType(fbTable.Tables(0).Rows(i)("dw"), String)
                    onqdno_Fh = strNo
                    onqdna_Fh = strNa
                    If CType(fbTable.Tables(0).Rows(i)("islock"), Integer) = 1 Then
                        onQDDe = Nothing
                        Call GetSys_qdkReCord(strid, onQDDe)
                        If onQDDe Is Nothing Then
                            Continue For
                        End If
                        onqdno_Fh = CType(onQDDe.Tables(0).Rows(0)("qd_no"), String)
                        onqdna_Fh = CType(onQDDe.Tables(0).Rows(0)("qd_na"), String)
                    End If
                    node = New TreeNode(onqdno_Fh & "  " & onqdna_Fh & "  " & strunit)
                    node.Tag = CType(fbTable.Tables(0).Rows(i)("qd_id"), Integer)
                    fbnode.Nodes.Add(node)
                Next
            Else
                For lind = 0 To fbTable.Tables(0).Rows.Count - 1
                    Strqdno = CType(fbTable.Tables(0).Rows(lind)("qd_no"), String)
                    strqdna = CType(fbTable.Tables(0).Rows(lind)("qd_na"), String)
                    strunit = CType(fbTable.Tables(0).Rows(lind)("dw"), String)
                    onqdno_Fh = Strqdno
                    onqdna_Fh = strqdna
                    node = New TreeNode(onqdno_Fh & "  " & onqdna_Fh & "  " & strunit)
                    node.Tag = CType(fbTable.Tables(0).Rows(lind)("qd_id"), Integer)
                    fbnode.Nodes.Add(node)
                Next
            End If
        Finally
        End Try
        fbTable.Dispose()
        fbTable = Nothing
    End Sub



    '加载清单项目特征
    Private Sub LoadSys_qd_xmtz2()
        ' The grid is cleared first, so each early exit below (no current row, failed query, no
        ' features) leaves it empty.
        grdxmtz.Rows.Clear()
        If Me.grdQD.CurrentRow Is Nothing Then Exit Sub
        Dim ds As DataSet = Nothing
        Dim strSql As String = "select tz_id, tz_na ,tz_nr,orderid,islook from sys_qd_xmtz2 where fx_no=? order by orderid"

        g_db.SqlParameters.Clear()
        ' Cell 2 of the current grdQD row is the fx_no key. The same value is also written as the
        ' first column of each feature row.
        g_db.SqlParameters.Add(CType(grdQD.CurrentRow.Cells(2).Value, String))
        If Not g_db.QueryInterfacePara(strSql, ds, "查询公共清单项目特征出错！") Then
            Exit Sub
        End If
        If ds Is Nothing Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If


        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' The values follow grdxmtz's column order. The third value is a 1-based running
            ' number, not orderid, so orderids 3, 7 and 9 show as 1, 2 and 3.
            Dim rowValues() As Object = {CType(grdQD.CurrentRow.Cells(2).Value, String), _
                                         ds.Tables(0).Rows(i)("orderid"), _
                                         i + 1, _
                                         ds.Tables(0).Rows(i)("tz_na"), _
                                         ds.Tables(0).Rows(i)("tz_nr")}
            grdxmtz.Rows.Add(rowValues)

        Next

        ds.Dispose()
        ds = Nothing
    End Sub

    '加载章
    Private Sub LoadChapter()
        Dim ChapterTable As DataSet = Nothing

        Dim strQuery As String = Nothing
        Dim node As TreeNode = Nothing
        Dim i As Integer

        ChapterTable = Nothing
        TreeViewDE.Nodes.Clear()
        strQuery = "select chapter ,chapter_no from sys_de_chapter "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strQuery, ChapterTable, "")
        ' An empty chapter table leaves the tree empty, since it was cleared above.
        If ChapterTable.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        node = Nothing

        For i = 0 To ChapterTable.Tables(0).Rows.Count - 1
            node = New TreeNode(CType(ChapterTable.Tables(0).Rows(i)("chapter"), String))
            ' The chapter_no stored in Name is what LoadSector reads back as its key.
            node.Name = CType(ChapterTable.Tables(0).Rows(i)("chapter_no"), String)
            Me.TreeViewDE.Nodes.Add(node)
            node.Nodes.Add("")
        Next
        ChapterTable.Dispose()
        ChapterTable = Nothing
    End Sub

    '加载节
    Private Sub LoadSector(ByVal ChapterNode As TreeNode)
        Dim SectorTable As DataSet = Nothing

        Dim strQuery As String = Nothing
        Dim node As TreeNode = Nothing
        Dim i As Integer
        Dim strChapterno As String

        SectorTable = Nothing

        strChapterno = ChapterNode.Name

        ' The chapter number from the node's Name goes into the SQL text itself rather than into a
        ' parameter, so the parameter list below is cleared and left empty.
        strQuery = "select sector,sector_no from sys_de_sector where chapter_no=" & strChapterno
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strQuery, SectorTable, "")
        If SectorTable.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        ' Clears the placeholder only after sectors were found. A chapter with none keeps its
        ' blank child.
        ChapterNode.Nodes.Clear()

        node = Nothing

        For i = 0 To SectorTable.Tables(0).Rows.Count - 1
            ' A sector with a null name still gets a node, with empty text, so its items can still
            ' be opened.
            If Convert.IsDBNull(SectorTable.Tables(0).Rows(i)("sector")) Then
                node = New TreeNode("")
            Else
                node = New TreeNode(CType(SectorTable.Tables(0).Rows(i)("sector"), String))
            End If


            node.Name = CType(SectorTable.Tables(0).Rows(i)("sector_no"), String)
            ChapterNode.Nodes.Add(node)
            node.Nodes.Add("")
        Next
        SectorTable.Dispose()
        SectorTable = Nothing
    End Sub


    '加载目
    Private Sub LoadItem(ByVal SectorNode As TreeNode)
        Dim ItemTable As DataSet = Nothing

        Dim strQuery As String = Nothing
        Dim node As TreeNode = Nothing
        Dim i As Integer
        Dim strSectorno As String

        ItemTable = Nothing

        strSectorno = SectorNode.Name

        ' As in LoadSector, the sector number from the node's Name is written into the SQL text
        ' rather than passed as a parameter.
        strQuery = "select item,item_no from sys_de_item where sector_no=" & strSectorno
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strQuery, ItemTable, "")
        If ItemTable.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        SectorNode.Nodes.Clear()

        node = Nothing
        For i = 0 To ItemTable.Tables(0).Rows.Count - 1
            ' For a row with a null item name, LoadDek1 is called on the sector node instead of
            ' adding a node. It runs once per such row, in row order among the named nodes.
            If (Convert.IsDBNull(ItemTable.Tables(0).Rows(i)("item"))) Then
                Call LoadDek1(SectorNode)
            Else
                node = New TreeNode(CType(ItemTable.Tables(0).Rows(i)("item"), String))
                node.Name = CType(ItemTable.Tables(0).Rows(i)("item_no"), String)
                SectorNode.Nodes.Add(node)
                node.Nodes.Add("")
            End If
        Next
        ItemTable.Dispose()
        ItemTable = Nothing
    End Sub

    '加载子目
    Private Sub LoadDek(ByVal ItemNode As TreeNode)
        Dim dkTable As DataSet = Nothing

        Dim strQuery As String = Nothing
        Dim node As TreeNode = Nothing
        Dim i As Integer
        Dim DeitemId As Integer

        dkTable = Nothing

        ' The item node's Name must convert to Integer. This conversion runs outside the Try
        ' below, so a non-numeric name raises to the caller.
        DeitemId = CType(ItemNode.Name, Integer)

        strQuery = "select de_no,de_na,de_dw,islock ,de_id from sys_dek where item_no=" & CType(DeitemId, String)
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strQuery, dkTable, "")
        If dkTable.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ItemNode.Nodes.Clear()
        Try

            node = Nothing
            Dim strNa As String
            Dim strNo As String
            Dim strid As Integer
            Dim onqdna_Fh As String
            Dim onqdno_Fh As String
            Dim onQDDe As DataSet
            Dim DeNum As String
            Dim strunit As String
            Dim lind As Integer
            Dim Strqdno As String
            Dim strqdna As String

            If WELSAVIOLockClass.MyCheck Then
                For i = 0 To dkTable.Tables(0).Rows.Count - 1
                    strNo = CType(dkTable.Tables(0).Rows(i)("de_no"), String)
                    strNa = CType(dkTable.Tables(0).Rows(i)("de_na"), String)
                    strid = CType(dkTable.Tables(0).Rows(i)("de_id"), Integer)

                    strunit = CType(dkTable.Tables(0).Rows(i)("de_dw"), String)
                    ' Removes each pair of adjacent spaces. "m  3" becomes "m3", while a run of
                    ' three leaves one space, so "10   m" becomes "10 m".
                    strunit = strunit.Replace("  ", "")
                    onqdno_Fh = strNo
                    onqdna_Fh = strNa
                    ' Locked entries follow the same rule as LoadQdk, but look up the replacement
                    ' through GetSys_dekReCord and read de_no and de_na.
                    If CType(dkTable.Tables(0).Rows(i)("islock"), Integer) = 1 Then
                        onQDDe = Nothing
                        Call GetSys_dekReCord(strid, onQDDe)
                        If onQDDe Is Nothing Then
                            Continue For
                        End If
                        onqdno_Fh = CType(onQDDe.Tables(0).Rows(0)("de_no"), String)
                        onqdna_Fh = CType(onQDDe.Tables(0).Rows(0)("de_na"), String)
                    End If
                    node = New TreeNode(onqdno_Fh & "  " & onqdna_Fh & "  " & strunit)

                    ' The Tag keeps this row's own de_id even when the text came from the
                    ' looked-up record.
                    node.Tag = CType(dkTable.Tables(0).Rows(i)("de_id"), Integer)
                    ItemNode.Nodes.Add(node)
                Next
            Else
                For lind = 0 To dkTable.Tables(0).Rows.Count - 1
                    Strqdno = CType(dkTable.Tables(0).Rows(lind)("de_no"), String)
                    strqdna = CType(dkTable.Tables(0).Rows(lind)("de_na"), String)
                    strunit = CType(dkTable.Tables(0).Rows(lind)("de_dw"), String)
                    strunit = strunit.Replace("  ", "")
                    onqdno_Fh = Strqdno
                    onqdna_Fh = strqdna
                    node = New TreeNode(onqdno_Fh & "  " & onqdna_Fh & "  " & strunit)

                    node.Tag = CType(dkTable.Tables(0).Rows(lind)("de_id"), Integer)
                    ItemNode.Nodes.Add(node)
                Next
            End If
        Catch ex As Exception
            ' Shows any error raised while nodes are built. Nodes added before the error stay
            ' under the item, and the blank child has already been cleared.
            MessageBox.Show(ex.Message)
        End Try
        dkTable.Dispose()
        dkTable = Nothing
    End Sub

End Class
