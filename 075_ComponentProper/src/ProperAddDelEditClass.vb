' Keeps a user-built library of bill items in pub_qdk, grouped by the categories in pub_fb. It
' also keeps their attached norms (pub_dek), item features (sys_qd_xmtz2) and the computation rows
' in pub_cpt_item_detail, pub_cpt_formula and pub_cpt_qdde_formula, all edited through the trees,
' grids and list that the caller hands in. Both trees fill lazily: each expand runs the loader for
' the next level, and that loader replaces a blank placeholder child. Double-clicking a leaf
' copies a system record (from GetSys_qdkReCord or GetSys_dekReCord) into a public table after the
' current grid row: later orderid values are shifted first and the grids are reloaded afterwards.
' Grid edit handlers need Preqdno and Predeno, which are captured when a cell is entered, to
' rename a code in every table that refers to it. Each query and command here clears
' g_db.SqlParameters before adding its own positional values, so parameter order must match the
' placeholders.
Imports System.Windows.Forms
Imports CadLib
Imports Func

''' <summary>
''' One instance holds per-form state: the control references, the codes captured before an edit and
''' two caches of decoded system records that last as long as the instance.
''' </summary>
Public Class ProperAddDelEditClass


    ''' <summary>
    ''' Bill-library tree: root nodes come from sys_qd_zyk, the second level from sys_qd_fbk, and
    ''' leaf nodes carry the system qd_id in Tag, which the double-click and insert handlers read
    ''' with CInt.
    ''' </summary>
    Public TreeViewQd As System.Windows.Forms.TreeView
    ''' <summary>
    ''' Norm-library tree of chapter, sector, item and norm levels; non-leaf nodes keep their
    ''' chapter_no, sector_no or item_no in Name for the next loader, and leaf nodes keep de_id in
    ''' Tag.
    ''' </summary>
    Public TreeViewDE As System.Windows.Forms.TreeView
    ''' <summary>
    ''' Category grid filled by Loadpub_fb; column 0 holds the pub_fb id, which becomes the pid of
    ''' the pub_qdk rows shown in grdqd.
    ''' </summary>
    Public grdZDY As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' The selected tab decides is_cs through GetIscs, so switching tabs changes which pub_qdk rows
    ''' every load, insert and renumber touches.
    ''' </summary>
    Public tabCtr As System.Windows.Forms.TabControl
    ''' <summary>
    ''' grdqd columns are 0 orderid, 1 display position, 2 qd_no, 3 qd_na, 4 dw; grdde uses the same
    ''' layout for de_no, de_na and de_dw; grdXmtz holds fx_no, orderid, position, tz_na and tz_nr.
    ''' </summary>
    Public grdqd, grdde, grdXmtz As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Items are read as text whose first space ends the norm code; the selected index, as a
    ''' string, is the key into pyczdekCol for the de_id.
    ''' </summary>
    Public ListBoxSelDEK As System.Windows.Forms.ListBox

    ''' <summary>
    ''' Cache of decoded sys_qdk records keyed by qd_id as a string; filled and read only by
    ''' GetSys_qdkReCord.
    ''' </summary>
    Private jmqdkCol As New Collection
    ''' <summary>
    ''' Cache of decoded sys_dek records keyed by de_id as a string; filled and read only by
    ''' GetSys_dekReCord.
    ''' </summary>
    Private jmdekCol As New Collection
    ''' <summary>
    ''' Looked up by ListBoxSelDEK_MouseDoubleClick with the list's SelectedIndex as a string key;
    ''' the stored value is converted to a de_id with CInt.
    ''' </summary>
    Private pyczdekCol As New Collection

    ''' <summary>
    ''' qd_no of the current grdqd row as it was before editing; grdQD_CellEndEdit uses it as the
    ''' key of the rows to rename and moves it to the new code afterwards.
    ''' </summary>
    Private Preqdno As String = ""
    ''' <summary>
    ''' de_no of the current grdde row before editing; with Preqdno it identifies one pub_dek row,
    ''' because norm codes are unique only within one fx_no.
    ''' </summary>
    Private Predeno As String = ""

    Private prefbNa As String = ""

    ''' <summary>
    ''' Value 1 makes norm insertion first ensure a bill item exists (InsertDEModeQD) and makes
    ''' LoadPub_qdk select its first row; value 0 allows UpdateProCptItemDE and the per-detail
    ''' branch of DelRepub_cpt_item_detail.
    ''' </summary>
    Private CalcModeFlag As Integer
    ''' <summary>
    ''' qd_id written for bill items that do not come from the system library, such as placeholders
    ''' and codes typed in by hand.
    ''' </summary>
    Private Const CumQdId As Integer = 10000
    ''' <summary>
    ''' de_id written for hand-entered or placeholder norms that have no system record.
    ''' </summary>
    Private Const CumDeId As Integer = 10000
    ''' <summary>
    ''' Only its first two characters are used, as the code prefix for placeholder bill items in the
    ''' three-argument InsertPub_qdk.
    ''' </summary>
    Private Const CumQdNo As String = "AB001"
    ''' <summary>
    ''' Only its first character is used, as the prefix passed to the one-argument CustomNextde_no
    ''' for placeholder norms.
    ''' </summary>
    Private Const CumDeNo As String = "B001"


    Private cutQdNo As String
    Private isCut As Boolean

    Private sign As SignFrom

    Public CellEdit As System.Windows.Forms.DataGridViewTextBoxEditingControl
    ''' <summary>
    ''' Unit that the four-argument InsertPub_qdk writes for the next copied bill item;
    ''' TreeViewQD_NodeMouseDoubleClick assigns it directly unless the system unit offers
    ''' alternatives, in which case UniteDlg is shown and this field keeps whatever value it holds
    ''' afterwards.
    ''' </summary>
    Public Shared dw As String = ""
    ''' <summary>
    ''' Written as the islook column of every new sys_qd_xmtz2 row created here; starts at 1 and is
    ''' changed only by SetCheck.
    ''' </summary>
    Public Shared islook As Integer = 1

    ''' <summary>
    ''' Stores the caller's controls and attaches handlers. grdXmtz and ListBoxSelDEK are not set
    ''' here, and ListBoxSelDEK must already be assigned because the last AddHandler dereferences
    ''' it.
    ''' </summary>
    Public Sub Init(ByRef outTreeViewQd As System.Windows.Forms.TreeView, ByRef outTreeViewDE As System.Windows.Forms.TreeView, ByRef outgrdZDY As System.Windows.Forms.DataGridView, ByRef outgrdqd As System.Windows.Forms.DataGridView, ByRef outgrdde As System.Windows.Forms.DataGridView, ByRef outtabCtr As System.Windows.Forms.TabControl)
        Me.TreeViewQd = outTreeViewQd
        Me.TreeViewDE = outTreeViewDE
        Me.grdZDY = outgrdZDY
        Me.tabCtr = outtabCtr
        Me.grdqd = outgrdqd
        Me.grdde = outgrdde

        ' Only these four handlers are attached in this method; TreeViewDE_AfterExpand and the
        ' grid edit handlers are not attached here.
        AddHandler Me.TreeViewQd.AfterExpand, AddressOf TreeViewQD_AfterExpand
        AddHandler Me.TreeViewQd.NodeMouseDoubleClick, AddressOf TreeViewQD_NodeMouseDoubleClick
        AddHandler Me.TreeViewDE.NodeMouseDoubleClick, AddressOf TreeViewDE_NodeMouseDoubleClick
        AddHandler Me.ListBoxSelDEK.MouseDoubleClick, AddressOf ListBoxSelDEK_MouseDoubleClick

    End Sub

    ''' <summary>
    ''' Reads the project's mode from the first prj_project row; returns -1 when the query reports
    ''' failure or the table is empty.
    ''' </summary>
    Private Function GetProInfoCaleMode() As Integer
        Dim sqlstr As String
        Dim ds As New DataSet
        sqlstr = "select mode from prj_project"

        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, ds, "查询当前工程算量模式出错！") = False Then Return -1
        If ds.Tables(0).Rows.Count = 0 Then Return -1
        Return CInt(ds.Tables(0).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Decides islook from the first sys_qd_xmtz2 row only: 1 sets islook to 1 and returns True,
    ''' any other value sets 0 and returns False. An empty table returns True and leaves islook as
    ''' it was; a failed query returns False without changing it.
    ''' </summary>
    Private Function SetCheck() As Boolean
        Dim ds As DataSet = Nothing
        Dim sqlstr As String
        sqlstr = "select * from sys_qd_xmtz2"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, ds, "查询特征出错") = False Then Return False
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then Return True
        If CInt(ds.Tables(0).Rows(0)("islook")) = 1 Then
            ds.Dispose()
            ds = Nothing
            islook = 1
            Return True
        Else
            ds.Dispose()
            ds = Nothing
            islook = 0
            Return False
        End If
    End Function

    ''' <summary>
    ''' Makes sure category fbId has at least one pub_qdk row for the current tab's is_cs. If a row
    ''' already exists nothing is written; otherwise a blank placeholder is inserted with orderid 1
    ''' + 1 = 2.
    ''' </summary>
    Private Sub InsertCaleModeQd(ByVal fbId As Integer)
        Dim sqlstr As String
        Dim ds As New DataSet
        Dim isc As Integer
        sqlstr = "SELECT COUNT(*) FROM pub_qdk WHERE pid=? and is_cs=?"
        isc = GetIscs()
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fbId)
        g_db.SqlParameters.Add(isc)
        ' On a failed count query the method returns without inserting, so no placeholder is
        ' created.
        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单出错！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        Dim qdcount As Integer = CInt(ds.Tables(0).Rows(0)(0))
        If qdcount > 0 Then Return
        InsertPub_qdk(fbId, isc, 1)
    End Sub
    '定额库的章
    Private Sub LoadZyk()
        ' Rebuilds the bill-tree roots from sys_qd_zyk. Each node gets zy_na as text and zy_no as
        ' Name; LoadQdk1 later filters sys_qdk by that Name.
        Dim strSql As String = Nothing
        Dim hRs As DataSet = Nothing
        Dim updateNode As TreeNode
        Dim i As Integer
        TreeViewQd.Nodes.Clear() '树视图节点

        strSql = "select zy_na ,zy_no from sys_qd_zyk "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, hRs, "")
        updateNode = Nothing

        For i = 0 To hRs.Tables(0).Rows.Count - 1
            updateNode = New TreeNode(CStr(hRs.Tables(0).Rows(i)("zy_na")))
            updateNode.Name = CStr(hRs.Tables(0).Rows(i)("zy_no"))
            TreeViewQd.Nodes.Add(updateNode)
            ' The blank child is removed when LoadFbk clears this node's children on its first
            ' expand, and stays if LoadFbk finds nothing to add.
            updateNode.Nodes.Add("") 'To create the '+' expand sign

        Next i
        hRs.Dispose()
        hRs = Nothing

    End Sub
    '添加分部子节点
    Private Sub LoadFbk(ByVal zyNode As TreeNode)
        ' Fills a root node with its sys_qd_fbk divisions. zy_no is looked up again by the node's
        ' text (not its Name), so with duplicate names the first row returned wins.
        Dim strSql As String = Nothing
        Dim hRs As DataSet = Nothing
        Dim zyName As String = zyNode.Text
        Dim zyno As String
        Dim subNode As TreeNode
        Dim i As Integer
        strSql = "select zy_no from sys_qd_zyk where zy_na=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(zyName)
        g_db.QueryInterfacePara(strSql, hRs, "")
        If (hRs.Tables(0).Rows.Count = 0) Then Return
        zyno = CStr(hRs.Tables(0).Rows(0)(0))

        ' Divisions are matched by prefix: zy_no "01" selects fb_no "0101" and "0102", because the
        ' parameter becomes "01%".
        strSql = "select fb_na from sys_qd_fbk  where fb_no like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(zyno & "%")
        g_db.QueryInterfacePara(strSql, hRs, "")
        ' With no division rows the method returns before clearing, so the placeholder child stays
        ' and the node still shows an expand sign.
        If (hRs.Tables(0).Rows.Count = 0) Then Return

        zyNode.Nodes.Clear()
        subNode = Nothing
        For i = 0 To hRs.Tables(0).Rows.Count - 1
            ' A division with no name makes LoadQdk1 clear this node and add the bill items that
            ' share its zy_no directly under it. Division nodes added earlier in the loop are
            ' removed by that clear; later rows are still appended.
            If Convert.IsDBNull(hRs.Tables(0).Rows(i)("fb_na")) Then
                LoadQdk1(zyNode)
                GoTo TagLoadQdk1Location
            End If
            subNode = New TreeNode(CStr(hRs.Tables(0).Rows(i)("fb_na")))
            zyNode.Nodes.Add(subNode)
            subNode.Nodes.Add("") 'To create the '+' expand sign

TagLoadQdk1Location:    Next i

        hRs.Dispose()
        hRs = Nothing

    End Sub

    ''' <summary>
    ''' Fills a division node with its sys_qdk bill items. fb_no is found by the node's text, and
    ''' leaves show code, name and unit separated by two spaces, with qd_id in Tag.
    ''' </summary>
    Private Sub LoadQdk(ByVal fbNode As TreeNode)
        Dim strSql As String = Nothing
        Dim hRs As DataSet = Nothing
        Dim fbName As String = fbNode.Text
        Dim fbno As String
        Dim i As Integer
        Dim basebatch As String '单位
        Dim qdid As Integer '清单ID
        Dim qdName As String
        Dim qdNo As String
        Dim mqdNo As String
        Dim mqdName As String
        Dim mirrorhRs As DataSet


        strSql = "select fb_no from sys_qd_fbk where fb_na=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fbName)
        g_db.QueryInterfacePara(strSql, hRs, "")

        If (hRs.Tables(0).Rows.Count = 0) Then Return
        fbno = CStr(hRs.Tables(0).Rows(0)(0))


        strSql = "select * from sys_qdk where fb_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fbno)
        g_db.QueryInterfacePara(strSql, hRs, "")
        ' No bill rows leaves the placeholder child in place, the same as in LoadFbk.
        If (hRs.Tables(0).Rows.Count = 0) Then Return


        '清空子节点
        fbNode.Nodes.Clear()
        ' Children are cleared only after rows are known to exist, so expanding again reloads this
        ' level from the database.
        Dim updateNode As TreeNode = Nothing


        Try

            ' With WELSAVIOLockClass.MyCheck True, rows with islock 1 show the qd_no and qd_na from
            ' GetSys_qdkReCord and are skipped when it returns Nothing. Otherwise every row is
            ' shown as stored.
            If WELSAVIOLockClass.MyCheck = True Then
                For i = 0 To hRs.Tables(0).Rows.Count - 1

                    qdNo = CStr(hRs.Tables(0).Rows(i)("qd_no"))
                    qdName = CStr(hRs.Tables(0).Rows(i)("qd_na"))
                    qdid = CInt(hRs.Tables(0).Rows(i)("qd_id"))
                    basebatch = CStr(hRs.Tables(0).Rows(i)("dw"))

                    mqdNo = qdNo
                    mqdName = qdName

                    If CInt(hRs.Tables(0).Rows(i)("islock")) = 1 Then
                        mirrorhRs = Nothing
                        GetSys_qdkReCord(qdid, mirrorhRs)
                        If mirrorhRs Is Nothing Then
                            Continue For
                        End If
                        mqdNo = CStr(mirrorhRs.Tables(0).Rows(0)("qd_no"))
                        mqdName = CStr(mirrorhRs.Tables(0).Rows(0)("qd_na"))
                    End If

                    updateNode = New TreeNode(mqdNo & "  " & mqdName & "  " & basebatch)
                    updateNode.Tag = CInt(hRs.Tables(0).Rows(i)("qd_id"))
                    fbNode.Nodes.Add(updateNode)

                Next i
                ' Jumps past the unlocked loop so the rows are not added twice.
                GoTo tagLoadQdk
            End If

            For i = 0 To hRs.Tables(0).Rows.Count - 1
                qdNo = CStr(hRs.Tables(0).Rows(i)("qd_no"))
                qdName = CStr(hRs.Tables(0).Rows(i)("qd_na"))
                basebatch = CStr(hRs.Tables(0).Rows(i)("dw"))


                mqdNo = qdNo
                mqdName = qdName


                updateNode = New TreeNode(mqdNo & "  " & mqdName & "  " & basebatch)
                updateNode.Tag = CInt(hRs.Tables(0).Rows(i)("qd_id"))
                fbNode.Nodes.Add(updateNode)

            Next i

        Finally

        End Try
tagLoadQdk:
        hRs.Dispose()
        hRs = Nothing
    End Sub


    '添加清单库
    Private Sub LoadQdk1(ByVal fbnode As TreeNode)
        ' Same as LoadQdk, but selects sys_qdk by zy_no taken from the node's Name. LoadFbk calls
        ' it when a division has no name, so the bill items hang directly under the root node.
        Dim strSql As String = Nothing
        Dim hRs As DataSet = Nothing
        Dim fbName As String = fbnode.Name
        Dim i As Integer
        Dim basebatch As String '单位
        Dim qdid As Integer '清单ID
        Dim qdName As String '清单名称
        Dim qdNo As String '清单编码
        Dim mqdNo As String
        Dim mqdName As String
        Dim mirrorhRs As DataSet


        strSql = "select * from sys_qdk where zy_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fbName)
        g_db.QueryInterfacePara(strSql, hRs, "")
        If (hRs.Tables(0).Rows.Count = 0) Then Return


        '清空子节点
        fbnode.Nodes.Clear()
        Dim updateNode As TreeNode = Nothing

        Try

            ' With WELSAVIOLockClass.MyCheck True, rows with islock 1 show the code and name from
            ' GetSys_qdkReCord and are left out when it returns Nothing; otherwise rows are shown
            ' as stored.
            If WELSAVIOLockClass.MyCheck = True Then
                For i = 0 To hRs.Tables(0).Rows.Count - 1

                    qdNo = CStr(hRs.Tables(0).Rows(i)("qd_no"))
                    qdName = CStr(hRs.Tables(0).Rows(i)("qd_na"))
                    qdid = CInt(hRs.Tables(0).Rows(i)("qd_id"))
                    basebatch = CStr(hRs.Tables(0).Rows(i)("dw"))

                    mqdNo = qdNo
                    mqdName = qdName

                    If CInt(hRs.Tables(0).Rows(i)("islock")) = 1 Then
                        mirrorhRs = Nothing
                        GetSys_qdkReCord(qdid, mirrorhRs)
                        If mirrorhRs Is Nothing Then
                            Continue For
                        End If
                        mqdNo = CStr(mirrorhRs.Tables(0).Rows(0)("qd_no"))
                        mqdName = CStr(mirrorhRs.Tables(0).Rows(0)("qd_na"))
                    End If

                    updateNode = New TreeNode(mqdNo & "  " & mqdName & "  " & basebatch)
                    updateNode.Tag = CInt(hRs.Tables(0).Rows(i)("qd_id"))
                    fbnode.Nodes.Add(updateNode)

                Next i
                ' Skips the plain loop below after the lock-aware loop has run.
                GoTo tagLoadQdk
            End If

            For i = 0 To hRs.Tables(0).Rows.Count - 1
                qdNo = CStr(hRs.Tables(0).Rows(i)("qd_no"))
                qdName = CStr(hRs.Tables(0).Rows(i)("qd_na"))
                basebatch = CStr(hRs.Tables(0).Rows(i)("dw"))


                mqdNo = qdNo
                mqdName = qdName


                updateNode = New TreeNode(mqdNo & "  " & mqdName & "  " & basebatch)
                updateNode.Tag = CInt(hRs.Tables(0).Rows(i)("qd_id"))
                fbnode.Nodes.Add(updateNode)
            Next i

        Finally

        End Try
tagLoadQdk:
        hRs.Dispose()
        hRs = Nothing

    End Sub

    ''' <summary>
    ''' Fills grdXmtz with the features of the selected bill item. sys_qd_xmtz2 uses the public
    ''' qd_no (grdqd column 2) as fx_no, and rows come sorted by orderid.
    ''' </summary>
    Private Sub LoadSys_qd_xmtz2()
        grdXmtz.Rows.Clear()
        If grdqd.CurrentRow Is Nothing Then Return

        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select tz_id, tz_na ,tz_nr,orderid,islook from sys_qd_xmtz2 where fx_no=? order by orderid"
        Dim fxno As String = CStr(grdqd.CurrentRow.Cells(2).Value) '公共分项序号

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单项目特征出错！") = False Then Return
        If ds Is Nothing Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' Column 1 keeps the stored orderid, which grdxmtz_CellEndEdit uses as the update key,
            ' while column 2 is only the 1-based position on screen.
            grdXmtz.Rows.Add(New Object() {CStr(grdqd.CurrentRow.Cells(2).Value), ds.Tables(0).Rows(i)("orderid"), i + 1, ds.Tables(0).Rows(i)("tz_na"), ds.Tables(0).Rows(i)("tz_nr")})
        Next
        ds.Dispose()
        ds = Nothing
    End Sub

    '添加定额库
    Private Sub LoadChapter()
        ' Rebuilds the norm-tree roots from sys_de_chapter, storing chapter_no in each node's Name
        ' for LoadSector.
        Dim strSql As String = Nothing
        Dim hRs As DataSet = Nothing
        Dim updateNode As TreeNode
        Dim i As Integer
        TreeViewDE.Nodes.Clear() '树视图节点

        strSql = "select chapter ,chapter_no from sys_de_chapter "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, hRs, "")
        ' An empty chapter table returns after the tree has already been cleared, so the tree
        ' stays empty.
        If hRs.Tables(0).Rows.Count = 0 Then Return

        updateNode = Nothing

        For i = 0 To hRs.Tables(0).Rows.Count - 1
            updateNode = New TreeNode(CStr(hRs.Tables(0).Rows(i)("chapter")))
            updateNode.Name = CStr(hRs.Tables(0).Rows(i)("chapter_no"))
            TreeViewDE.Nodes.Add(updateNode)
            updateNode.Nodes.Add("") 'To create the '+' expand sign

        Next i
        hRs.Dispose()
        hRs = Nothing
    End Sub

    ''' <summary>
    ''' Fills a chapter node with sectors by chapter_no. A null sector name gives a node with blank
    ''' text that can still be expanded, because its Name (sector_no) is still set.
    ''' </summary>
    Private Sub LoadSector(ByVal ChapterNode As TreeNode)
        Dim strSql As String = Nothing
        Dim chapterOrAppID As String = ChapterNode.Name '获取章id
        Dim appNode As TreeNode
        Dim hRs As DataSet = Nothing
        Dim i As Integer
        strSql = "select sector,sector_no from sys_de_sector where chapter_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(chapterOrAppID)
        g_db.QueryInterfacePara(strSql, hRs, "")

        If (hRs.Tables(0).Rows.Count = 0) Then Return
        ChapterNode.Nodes.Clear()
        appNode = Nothing
        For i = 0 To hRs.Tables(0).Rows.Count - 1
            If Convert.IsDBNull(hRs.Tables(0).Rows(i)("sector")) Then
                appNode = New TreeNode("")
            Else
                appNode = New TreeNode(CStr(hRs.Tables(0).Rows(i)("sector")))
            End If

            appNode.Name = CStr(hRs.Tables(0).Rows(i)("sector_no"))
            ChapterNode.Nodes.Add(appNode)
            appNode.Nodes.Add("") 'To create the '+' expand sign
        Next i
        hRs.Dispose()
        hRs = Nothing
    End Sub

    ''' <summary>
    ''' Fills a sector node with items by sector_no; each item keeps item_no in Name, which LoadDek
    ''' converts with CInt, so item numbers must be numeric.
    ''' </summary>
    Private Sub LoadItem(ByVal SectorNode As TreeNode)
        Dim strSql As String = Nothing
        Dim sectorOrAppID As String = SectorNode.Name
        Dim appNode As TreeNode
        Dim hRs As DataSet = Nothing
        Dim i As Integer
        strSql = "select item,item_no from sys_de_item where sector_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(sectorOrAppID)
        g_db.QueryInterfacePara(strSql, hRs, "")
        If (hRs.Tables(0).Rows.Count = 0) Then Return
        SectorNode.Nodes.Clear()
        appNode = Nothing
        For i = 0 To hRs.Tables(0).Rows.Count - 1
            ' A row with no item name means norms hang directly under the sector: LoadDek1 clears
            ' the sector node and adds them, dropping any item nodes added earlier in this loop.
            If Convert.IsDBNull(hRs.Tables(0).Rows(i)("item")) Then
                LoadDek1(SectorNode)
                GoTo TagLoaditemLocation
            End If
            appNode = New TreeNode(CStr(hRs.Tables(0).Rows(i)("item")))
            appNode.Name = CStr(hRs.Tables(0).Rows(i)("item_no"))
            SectorNode.Nodes.Add(appNode)

            appNode.Nodes.Add("") 'To create the '+' expand sign
TagLoaditemLocation:        Next i
        hRs.Dispose()
        hRs = Nothing
    End Sub

    ''' <summary>
    ''' Fills an item node with norms. Leaf text is code, two spaces, name, two spaces, unit; the
    ''' double-click and button handlers take everything before the first double space as the norm
    ''' code.
    ''' </summary>
    Private Sub LoadDek(ByVal ItemNode As TreeNode)
        Dim strSql As String = Nothing
        Dim hRs As DataSet = Nothing
        Dim pid As Integer = CInt(ItemNode.Name) '目id
        Dim i As Integer
        Dim deno As String 'deno定额编码
        Dim deid As Integer
        Dim dena As String 'dena定额名称
        Dim dedw As String 'dedw定额单位
        Dim mdeno As String
        Dim mdena As String
        Dim mirrorhRs As DataSet
        ' The item number is joined into the SQL text as the integer from CInt(ItemNode.Name)
        ' rather than passed as a parameter.
        strSql = "select de_no,de_na,de_dw,islock ,de_id from sys_dek where item_no=" & CStr(pid)

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, hRs, "")

        If hRs.Tables(0).Rows.Count = 0 Then Return
        ItemNode.Nodes.Clear()
        Dim updateNode As TreeNode = Nothing
        '循环添加子节点
        Try
            If WELSAVIOLockClass.MyCheck = True Then
                For i = 0 To hRs.Tables(0).Rows.Count - 1
                    ' Convert.ToString turns DBNull into an empty string here, so a missing code,
                    ' name or unit does not throw.
                    deno = Convert.ToString(hRs.Tables(0).Rows(i)("de_no"))
                    dena = Convert.ToString(hRs.Tables(0).Rows(i)("de_na"))
                    deid = CInt(hRs.Tables(0).Rows(i)("de_id"))
                    dedw = Convert.ToString(hRs.Tables(0).Rows(i)("de_dw"))
                    ' Double spaces inside the unit are removed. Code parsing only looks at the
                    ' first double space, which comes right after the code.
                    dedw = dedw.Replace("  ", "")
                    mdeno = deno
                    mdena = dena

                    ' Locked rows show the decoded code and name from GetSys_dekReCord; a row
                    ' whose record comes back as Nothing is left out of the tree.
                    If CInt(hRs.Tables(0).Rows(i)("islock")) = 1 Then
                        mirrorhRs = Nothing
                        GetSys_dekReCord(deid, mirrorhRs)
                        If mirrorhRs Is Nothing Then
                            Continue For
                        End If
                        mdeno = CStr(mirrorhRs.Tables(0).Rows(0)("de_no"))
                        mdena = CStr(mirrorhRs.Tables(0).Rows(0)("de_na"))
                    End If


                    updateNode = New TreeNode(mdeno & "  " & mdena & "  " & dedw)
                    updateNode.Tag = CInt(hRs.Tables(0).Rows(i)("de_id"))
                    ItemNode.Nodes.Add(updateNode)
                Next i
                GoTo TagLoadDekLocation
            End If

            For i = 0 To hRs.Tables(0).Rows.Count - 1
                deno = Convert.ToString(hRs.Tables(0).Rows(i)("de_no"))
                dena = Convert.ToString(hRs.Tables(0).Rows(i)("de_na"))
                dedw = Convert.ToString(hRs.Tables(0).Rows(i)("de_dw"))
                dedw = dedw.Replace("  ", "")
                mdeno = deno

                mdena = dena

                updateNode = New TreeNode(mdeno & "  " & mdena & "  " & dedw)
                updateNode.Tag = CInt(hRs.Tables(0).Rows(i)("de_id"))
                ItemNode.Nodes.Add(updateNode)

            Next i
        Catch ex As Exception

        End Try
TagLoadDekLocation:

        hRs.Dispose()
        hRs = Nothing
    End Sub

    ''' <summary>
    ''' Norms that belong directly to a sector (see LoadItem), selected by sector_no from the node's
    ''' Name and built like LoadDek's leaves.
    ''' </summary>
    Private Sub LoadDek1(ByVal prerant As TreeNode)
        Dim strSql As String = Nothing
        Dim hRs As DataSet = Nothing
        Dim pid As Integer = CInt(prerant.Name) '目id
        Dim i As Integer

        Dim deno As String 'deno定额编码
        Dim deid As Integer '定额id
        Dim dena As String 'dena定额名称
        Dim dedw As String 'dedw定额单位

        Dim mdeno As String
        Dim mdena As String
        Dim mirrorhRs As DataSet


        strSql = "select de_no,de_na,de_dw,islock,de_id from sys_dek where sector_no=" & CStr(pid)

        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSql, hRs, "")

        If hRs.Tables(0).Rows.Count = 0 Then Return
        prerant.Nodes.Clear()
        Dim updateNode As TreeNode = Nothing
        '循环添加子节点
        Try
            If WELSAVIOLockClass.MyCheck = True Then
                updateNode = Nothing
                For i = 0 To hRs.Tables(0).Rows.Count - 1
                    ' Unlike LoadDek, CStr is used and there is no Catch, so a DBNull code, name
                    ' or unit makes this method throw to its caller.
                    deno = CStr(hRs.Tables(0).Rows(i)("de_no"))
                    dena = CStr(hRs.Tables(0).Rows(i)("de_na"))
                    deid = CInt(hRs.Tables(0).Rows(i)("de_id"))
                    dedw = CStr(hRs.Tables(0).Rows(i)("de_dw"))
                    dedw = dedw.Replace("  ", "")
                    mdeno = deno
                    mdena = dena

                    If CInt(hRs.Tables(0).Rows(i)("islock")) = 1 Then
                        mirrorhRs = Nothing
                        GetSys_dekReCord(deid, mirrorhRs)
                        If mirrorhRs Is Nothing Then
                            Continue For
                        End If
                        mdeno = CStr(mirrorhRs.Tables(0).Rows(0)("de_no"))
                        mdena = CStr(mirrorhRs.Tables(0).Rows(0)("de_na"))
                    End If

                    updateNode = New TreeNode(mdeno & "  " & mdena & "  " & dedw)
                    updateNode.Tag = CInt(hRs.Tables(0).Rows(i)("de_id"))
                    prerant.Nodes.Add(updateNode)

                Next i
                GoTo TagLoadDekLocation
            End If
            Dim updateNode2 As TreeNode

            updateNode2 = Nothing
            For i = 0 To hRs.Tables(0).Rows.Count - 1
                deno = CStr(hRs.Tables(0).Rows(i)("de_no"))
                dena = CStr(hRs.Tables(0).Rows(i)("de_na"))
                dedw = CStr(hRs.Tables(0).Rows(i)("de_dw"))
                dedw = dedw.Replace("  ", "")
                mdeno = deno

                mdena = dena

                updateNode2 = New TreeNode(mdeno & "  " & mdena & "  " & dedw)
                updateNode2.Tag = CInt(hRs.Tables(0).Rows(i)("de_id"))
                prerant.Nodes.Add(updateNode2)

            Next i


        Finally

        End Try
TagLoadDekLocation:
        hRs.Dispose()
        hRs = Nothing
    End Sub


    ''' <summary>
    ''' Reloads the category grid from pub_fb in orderid order; columns are id, orderid and name.
    ''' </summary>
    Private Sub Loadpub_fb()
        Dim sqlstr As String = Nothing
        Dim hRs As DataSet = Nothing
        grdZDY.Rows.Clear()
        sqlstr = "select * from pub_fb order by orderid"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlstr, hRs, "查询自定义清单分类表不成功！") Then Return
        If hRs Is Nothing Then Return
        If hRs.Tables(0).Rows.Count = 0 Then Return

        For i As Integer = 0 To hRs.Tables(0).Rows.Count - 1
            grdZDY.Rows.Add(New Object() {hRs.Tables(0).Rows(i)("id"), hRs.Tables(0).Rows(i)("orderid"), hRs.Tables(0).Rows(i)("name")})
        Next

        hRs.Dispose()
        hRs = Nothing
    End Sub

    ''' <summary>
    ''' Reloads grdqd with the selected category's pub_qdk rows for the current is_cs, sorted by
    ''' orderid. Column 1 shows the position i + 1, not the stored orderid, so gaps in orderid are
    ''' not visible.
    ''' </summary>
    Private Sub LoadPub_qdk()
        Dim sqlstr As String
        Dim ds As DataSet = Nothing
        grdqd.Rows.Clear()
        If grdZDY.CurrentRow Is Nothing Then Return
        sqlstr = "select * from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CInt(grdZDY.CurrentRow.Cells(0).Value))
        g_db.SqlParameters.Add(GetIscs())
        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单库出错！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            grdqd.Rows.Add(New Object() {CInt(ds.Tables(0).Rows(i)("orderid")), i + 1, CStr(ds.Tables(0).Rows(i)("qd_no")), CStr(ds.Tables(0).Rows(i)("qd_na")), CStr(ds.Tables(0).Rows(i)("dw"))})
        Next
        ' In mode 1 the first row's code cell becomes current, so later handlers that read
        ' grdqd.CurrentRow act on it.
        If CalcModeFlag = 1 Then
            grdqd.CurrentCell = grdqd.Rows(0).Cells(2)
        End If

        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Reloads grdde with the norms whose fx_no equals the current bill code, sorted by orderid;
    ''' with no current bill row the grid is just left empty.
    ''' </summary>
    Private Sub LoadPub_dek()
        Dim sqlstr As String = Nothing
        Dim ds As DataSet = Nothing

        grdde.Rows.Clear()
        If grdqd.CurrentRow Is Nothing Then Return
        sqlstr = "select * from pub_dek where fx_no=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(CStr(grdqd.CurrentRow.Cells(2).Value))
        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共定额库出错！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return


        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            grdde.Rows.Add(New Object() {CInt(ds.Tables(0).Rows(i)("orderid")), i + 1, CStr(ds.Tables(0).Rows(i)("de_no")), CStr(ds.Tables(0).Rows(i)("de_na")), CStr(ds.Tables(0).Rows(i)("de_dw"))})
        Next
        ds.Dispose()
        ds = Nothing
    End Sub

    '章展开时添加节点
    Private Sub TreeViewQD_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        ' Level 0 (specialty) expands into divisions and level 1 (division) into bill items;
        ' leaves have no children, so they are never expanded.
        If (e.Node Is Nothing) Then Return
        If (e.Node.Level = 0) Then

            LoadFbk(e.Node)

        ElseIf (e.Node.Level = 1) Then
            LoadQdk(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Levels 0 to 2 load sectors, items and norms. Norm leaves, including those LoadDek1 places at
    ''' level 2, have no children and so never raise this event.
    ''' </summary>
    Private Sub TreeViewDE_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If (e.Node Is Nothing) Then Return
        If (e.Node.Level = 0) Then
            LoadSector(e.Node)
        ElseIf (e.Node.Level = 1) Then
            LoadItem(e.Node)
        ElseIf (e.Node.Level = 2) Then
            LoadDek(e.Node)
        End If
    End Sub

    '添加自己项目时 自定义清单类型表添加一行
    Private Sub Addpub_fb()
        ' Adds a category with an empty name after the current maximum id and orderid; the three
        ' values are positional and must match pub_fb's column order.
        Dim id As Integer = GetPub_fbNextid()
        Dim orderid As Integer = GetPub_fbNextOrderid()
        Dim sqlstr As String = "insert into pub_fb values(?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sqlstr, True, "新增自定义清单类型表不成功！", CommandType.Text)
    End Sub

    '双击添加公共清单库
    Private Sub TreeViewQD_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Copies the double-clicked system bill item into the selected category, just after the
        ' current grdqd row, then copies its features and reloads the grids. Only leaves are
        ' accepted, and a category row must be selected.
        Dim qdid As Integer 'qdid清单编码
        Dim iscs As Integer '是否措施
        Dim hRs As DataSet
        Dim dw As String
        Dim QdNo As String
        Dim pid As Integer
        Dim curRowIndex As Integer 'Rowindex
        If TreeViewQd.SelectedNode Is Nothing Then Exit Sub
        If TreeViewQd.SelectedNode.Nodes.Count <> 0 Then Exit Sub
        If Me.grdZDY.CurrentRow Is Nothing Then Exit Sub


        qdid = CInt(TreeViewQd.SelectedNode.Tag)
        hRs = Nothing
        GetSys_qdkReCord(qdid, hRs)

        If hRs Is Nothing Then Exit Sub

        If hRs.Tables Is Nothing Then Exit Sub
        If hRs.Tables(0).Rows.Count = 0 Then Exit Sub

        '对话单位计算模式
        dw = GetqdDW(qdid)
        ' A unit containing "/", "、" or "(" offers alternatives, so UniteDlg receives the qdid and
        ' unit; otherwise the shared dw is set directly and used by InsertPub_qdk.
        If dw.Contains("/") Or dw.Contains("、") Or dw.Contains("(") Then '统一回话按
            Dim dlg As New UniteDlg
            dlg.qdid = qdid
            dlg.dw = dw
            dlg.ShowDialog()
            dlg.Dispose()
        Else
            ProperAddDelEditClass.dw = dw
        End If

        ' The code is computed before the insert from the same prefix InsertPub_qdk uses, so it
        ' matches the code the new row receives; AddSys_qd_xmtz2 relies on this to find the row.
        QdNo = GetPub_qdkNextqdno(CStr(hRs.Tables(0).Rows(0)("qd_no")))


        iscs = GetIscs()

        If Me.grdqd.CurrentRow Is Nothing Then
            pid = 0
            curRowIndex = -1
        Else
            ' Despite its name, pid holds the current row's orderid and is passed as
            ' InsertPub_qdk's orderid: with orderid 3 current, rows above 3 move up one and the
            ' new row gets 4.
            pid = CInt(Me.grdqd.CurrentRow.Cells(0).Value)
            curRowIndex = Me.grdqd.CurrentRow.Index
        End If

        InsertPub_qdk(CInt(Me.grdZDY.CurrentRow.Cells(0).Value), CInt(hRs.Tables(0).Rows(0)("qd_id")), iscs, pid)

        Me.AddSys_qd_xmtz2(QdNo)

        LoadSys_qd_xmtz2() '加载公共项目特征
        LoadPub_qdk()
        ' After reloading by orderid the new row sits right below the old current row; with no
        ' current row, -1 + 1 selects row 0.
        Me.grdqd.CurrentCell = Me.grdqd.Rows(curRowIndex + 1).Cells(1)

    End Sub


    ''' <summary>
    ''' Inserts a copy of system bill item qdid into category pid just after position orderid. First
    ''' the later rows are shifted, then the code is built from the system qd_no, and the twelve
    ''' values are written in pub_qdk column order.
    ''' </summary>
    Private Sub InsertPub_qdk(ByVal pid As Integer, ByVal qdid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        UpdatePub_qdkOrderid(pid, iscs, orderid)
        Dim mirrorhrs As DataSet = Nothing
        GetSys_qdkReCord(qdid, mirrorhrs)

        If mirrorhrs Is Nothing Then Return
        ' The next free code under the system code's prefix, e.g. system "010101001" with
        ' "010101001001" already present gives "010101001002".
        Dim qdno As String = GetPub_qdkNextqdno(CStr(mirrorhrs.Tables(0).Rows(0)("qd_no")))

        Dim sqlstr As String = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(mirrorhrs.Tables(0).Rows(0)("qd_id"))
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add(mirrorhrs.Tables(0).Rows(0)("zy_no"))
        g_db.SqlParameters.Add(mirrorhrs.Tables(0).Rows(0)("zy_na"))
        g_db.SqlParameters.Add(mirrorhrs.Tables(0).Rows(0)("fb_no"))
        g_db.SqlParameters.Add(mirrorhrs.Tables(0).Rows(0)("fb_na"))
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(mirrorhrs.Tables(0).Rows(0)("qd_na"))
        g_db.SqlParameters.Add(ProperAddDelEditClass.dw)
        g_db.SqlParameters.Add(mirrorhrs.Tables(0).Rows(0)("qd_sx"))
        ' The new row takes the slot freed by UpdatePub_qdkOrderid, one above the row it follows.
        g_db.SqlParameters.Add(orderid + 1)
        g_db.ExecSQLPara(sqlstr, True, "保存公共清单库出错", CommandType.Text)

        Dim curRowIndex As Integer = 0

        ' The grid row is added here for immediate display; callers reload grdqd from the database
        ' right afterwards, which replaces it.
        If Me.grdqd.CurrentRow Is Nothing Then
            Me.grdqd.Rows.Add(New Object() {orderid + 1, 1, qdno, mirrorhrs.Tables(0).Rows(0)("qd_na"), ProperAddDelEditClass.dw})
            curRowIndex = -1
        Else
            Me.grdqd.Rows.Insert(Me.grdqd.CurrentRow.Index + 1, New Object() {orderid + 1, orderid + 1, qdno, mirrorhrs.Tables(0).Rows(0)("qd_na"), ProperAddDelEditClass.dw})
            curRowIndex = Me.grdqd.CurrentRow.Index
        End If


        Me.grdqd.CurrentCell = Me.grdqd.Rows(curRowIndex + 1).Cells(1)

    End Sub

    Private Sub BtnAddqd_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Appends a copy of system bill item qdid at the end of category pid: orderid is the current
    ''' maximum for pid and is_cs plus 1, and the unit comes from the dw argument rather than the
    ''' shared field.
    ''' </summary>
    Private Sub AddPub_qdk(ByVal pid As Integer, ByVal qdid As Integer, ByVal iscs As Integer, ByVal dw As String)
        Dim mirrorObj As DataSet = Nothing
        Dim QdNo As String
        Dim pre As String
        Dim orderid As Integer
        GetSys_qdkReCord(qdid, mirrorObj)

        If mirrorObj Is Nothing Then Return
        If mirrorObj.Tables(0).Rows.Count = 0 Then Return

        pre = CStr(mirrorObj.Tables(0).Rows(0)("qd_no"))
        QdNo = GetPub_qdkNextqdno(pre)
        orderid = GetPub_qdkNextOrderid(pid, iscs)
        Dim sqlstr As String = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("qd_id"))
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("zy_no"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("zy_na"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("fb_no"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("fb_na"))
        g_db.SqlParameters.Add(QdNo)
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("qd_na"))
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("qd_sx"))
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sqlstr, True, "保存公共清单库出错", CommandType.Text)

        mirrorObj.Dispose()
        mirrorObj = Nothing
    End Sub

    ''' <summary>
    ''' Copies the feature names of the system bill item behind public code pubqdno into
    ''' sys_qd_xmtz2. The chain is pub_qdk qd_id, then the system record (decoded if locked), then
    ''' the distinct names in sys_qd_xmtz for that system code.
    ''' </summary>
    Private Sub AddSys_qd_xmtz2(ByVal pubqdno As String)
        Dim xmtzna As String() = Nothing
        Dim qdid As Integer = GetSys_qdkid(pubqdno)
        Dim hrsmirr As DataSet = Nothing
        Dim qdno As String
        GetSys_qdkReCord(qdid, hrsmirr)
        If hrsmirr Is Nothing Then Return
        qdno = CStr(hrsmirr.Tables(0).Rows(0)("qd_no"))

        GetXmtzna(qdno, xmtzna) '清单项目特征名称
        If xmtzna Is Nothing Then Return
        Dim sqlstr As String = "insert into sys_qd_xmtz2 values(?,?,?,?,?,?)"
        Dim tzrs As DataSet
        Dim orderid As Integer

        For i As Integer = 0 To xmtzna.Length - 1
            tzrs = Nothing
            ' The next orderid is queried again on every pass, after the previous insert, so two
            ' names added to a code with no features get orderid 1 and 2.
            orderid = Getcmtz_NextOrderid(pubqdno) '获取序号
            ' tz_id is copied from the first sys_qd_xmtz row matching this system code and feature
            ' name.
            GetSys_qd_xmtzReCord(pubqdno, xmtzna(i), tzrs)
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pubqdno)
            g_db.SqlParameters.Add(tzrs.Tables(0).Rows(0)("tz_id"))
            g_db.SqlParameters.Add(xmtzna(i))
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add(orderid)
            g_db.SqlParameters.Add(ProperAddDelEditClass.islook)
            g_db.ExecSQLPara(sqlstr, True, "插入公共项目特征出错！", CommandType.Text)
        Next
    End Sub

    '双击树添加在此添加定额
    Private Sub TreeViewDE_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        ' Inserts the double-clicked system norm under the current bill item, just after the
        ' current grdde row. With no current norm row, pid is 1, so rows above 1 shift and the new
        ' norm gets orderid 2.
        Dim deid As Integer 'deid定额编码
        Dim sth As String '暂时字符串
        Dim deno As String
        Dim dename As String
        Dim pid As Integer

        Dim curRowIndex As Integer 'Rowindex
        If TreeViewDE.SelectedNode Is Nothing Then Exit Sub
        If TreeViewDE.SelectedNode.Nodes.Count <> 0 Then Exit Sub


        If Me.grdde.CurrentRow Is Nothing Then
            pid = 1
            curRowIndex = -1
        Else
            pid = CInt(Me.grdde.CurrentRow.Cells(0).Value)
            curRowIndex = Me.grdde.CurrentRow.Index
        End If

        ' In mode 1 a bill item must exist first: InsertDEModeQD creates a placeholder if the
        ' category is empty and selects the last bill row, which then receives the norm.
        If Me.CalcModeFlag = 1 Then
            InsertDEModeQD()
        End If

        If Me.grdqd.CurrentRow Is Nothing Then Exit Sub
        sth = TreeViewDE.SelectedNode.Text
        If sth = "" Then Exit Sub
        ' Leaf text from LoadDek and LoadDek1 begins with the code followed by two spaces, so this
        ' is the system norm code.
        deno = sth.Substring(0, sth.IndexOf("  "))
        ' dename is only a suffix: empty when no norm under this bill item starts with the code
        ' yet, otherwise "T" plus two digits, e.g. "1-1" already present gives "T01", stored as
        ' "1-1T01".
        dename = CustomNextde_no(deno, CStr(Me.grdqd.CurrentRow.Cells(2).Value))
        deid = CInt(TreeViewDE.SelectedNode.Tag)

        InsertPub_dek(CStr(Me.grdqd.CurrentRow.Cells(2).Value), deid, dename, pid)

        LoadPub_dek()
        ' Selects the inserted row, which is just below the old current row after the reload.
        Me.grdde.CurrentCell = Me.grdde.Rows(curRowIndex + 1).Cells(1)
        ' On the first tab in mode 0, a norm detail row is added under every pub_cpt_item_detail
        ' row of this bill item, using the values of the newly selected norm row.
        If Me.tabCtr.SelectedIndex = 0 AndAlso Me.CalcModeFlag = 0 Then
            UpdateProCptItemDE(CStr(grdqd.CurrentRow.Cells(2).Value), CStr(grdde.CurrentRow.Cells(2).Value), CStr(grdde.CurrentRow.Cells(3).Value), CStr(grdde.CurrentRow.Cells(4).Value))
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the tree double-click, but for a norm picked from the list: the code ends at
    ''' the first single space and the de_id comes from pyczdekCol by list index.
    ''' </summary>
    Private Sub ListBoxSelDEK_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim deid As Integer '定额编码
        Dim sth As String '暂时字符串
        Dim deno As String
        Dim dename As String
        Dim pid As Integer

        Dim curRowIndex As Integer 'Rowindex
        If Me.ListBoxSelDEK.SelectedItem Is Nothing Then Exit Sub
        If Trim(Me.ListBoxSelDEK.SelectedItem.ToString).Length = 0 Then Exit Sub
        If grdde.CurrentRow Is Nothing Then
            pid = 1
            curRowIndex = -1

        Else
            pid = CInt(grdde.CurrentRow.Cells(0).Value)
            curRowIndex = grdde.CurrentRow.Index
        End If

        If Me.CalcModeFlag = 1 Then
            InsertDEModeQD()
        End If

        If Me.grdqd.CurrentRow Is Nothing Then Exit Sub

        sth = ListBoxSelDEK.SelectedItem.ToString
        deno = sth.Substring(0, sth.IndexOf(" "))
        dename = CustomNextde_no(deno, CStr(grdqd.CurrentRow.Cells(2).Value))
        deid = CInt(pyczdekCol.Item(CStr(ListBoxSelDEK.SelectedIndex)))

        InsertPub_dek(CStr(Me.grdqd.CurrentRow.Cells(2).Value), deid, dename, pid)

        LoadPub_dek()
        grdde.CurrentCell = grdde.Rows(curRowIndex + 1).Cells(1)

        If Me.tabCtr.SelectedIndex = 0 AndAlso Me.CalcModeFlag = 0 Then

            UpdateProCptItemDE(CStr(grdqd.CurrentRow.Cells(2).Value), CStr(grdde.CurrentRow.Cells(2).Value), CStr(grdde.CurrentRow.Cells(3).Value), CStr(grdde.CurrentRow.Cells(4).Value))
        End If


    End Sub

    ''' <summary>
    ''' Used in mode 1 before adding a norm: needs a selected category, ensures it has a pub_qdk row
    ''' for the current is_cs, reloads the grid and moves to the last bill row's code cell.
    ''' </summary>
    Private Sub InsertDEModeQD()

        If Me.grdZDY.CurrentRow Is Nothing Then
            MsgBox("分部名称不能为空", MsgBoxStyle.Information, "提示信息")
            Return
        End If
        InsertCaleModeQd(CInt(Me.grdZDY.CurrentRow.Cells(0).Value))
        LoadPub_qdk()
        Me.grdqd.CurrentCell = Me.grdqd.Rows(Me.grdqd.Rows.Count - 1).Cells(2) ' 转到最后一行
    End Sub

    ''' <summary>
    ''' Appends the selected system norm at the end of the current bill item. It is refused when the
    ''' same code already exists under that item, and the code is stored without a suffix.
    ''' </summary>
    Private Sub BtnAddde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim deid As Integer 'deid定额编码
        Dim sth As String '暂时字符串
        Dim deno As String
        If Me.TreeViewDE.SelectedNode Is Nothing Then Exit Sub
        If Me.TreeViewDE.SelectedNode.Nodes.Count > 0 Then Exit Sub

        If Me.grdqd.CurrentRow Is Nothing Then
            Exit Sub
        End If
        sth = TreeViewDE.SelectedNode.Text
        deno = sth.Substring(0, sth.IndexOf("  "))
        deid = CInt(TreeViewDE.SelectedNode.Tag)
        ' IsRepeatDeno also answers True when its query fails, so the message appears in that case
        ' too.
        If IsRepeatDeno(deno, CStr(Me.grdqd.CurrentRow.Cells(2).Value)) = False Then
            AddPub_dek(CStr(Me.grdqd.CurrentRow.Cells(2).Value), deid)
            LoadPub_dek()
        Else
            MsgBox("定额编码重复！")
            Exit Sub
        End If
        Me.grdde.CurrentCell = Me.grdde.Rows(Me.grdde.Rows.Count - 1).Cells(1)
    End Sub

    ''' <summary>
    ''' Appends a copy of system norm deid under bill code fxno with orderid = max + 1, keeping the
    ''' system item_id. It then adds matching norm rows to both computation tables for the bill
    ''' item.
    ''' </summary>
    Private Sub AddPub_dek(ByVal fxno As String, ByVal deid As Integer)
        Dim fhrs As DataSet = Nothing
        GetSys_dekReCord(deid, fhrs)
        If fhrs Is Nothing Then Return
        Dim Orderid As Integer = GetPub_dekNextOrderid(fxno)
        Dim sqlstr As String = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("chapter_no"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("chapter"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("sector_no"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("sector"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("item_no"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("item"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("item_id"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("de_id"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("de_no"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("de_na"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("de_dw"))
        g_db.SqlParameters.Add(fhrs.Tables(0).Rows(0)("de_sx"))
        g_db.SqlParameters.Add(Orderid)
        g_db.ExecSQLPara(sqlstr, True, "保存公共定额库出错", CommandType.Text)

        ' Children are added only where the bill item already has computation rows; with none,
        ' nothing more is written.
        AddRepub_cpt_item_detail(fxno, CStr(fhrs.Tables(0).Rows(0)("de_no")), CStr(fhrs.Tables(0).Rows(0)("de_na")), CStr(fhrs.Tables(0).Rows(0)("de_dw")))
        Addpub_cpt_qdde_formula(fxno, CStr(fhrs.Tables(0).Rows(0)("de_no")), CStr(fhrs.Tables(0).Rows(0)("de_na")), CStr(fhrs.Tables(0).Rows(0)("de_dw")))
        fhrs.Dispose()
        fhrs = Nothing

    End Sub

    ''' <summary>
    ''' For each pub_cpt_item_detail row whose qd_no is the bill code, adds a child row carrying the
    ''' norm: a new id from DBOperationClass.GetNextDetailid, the same pid, the bill row's id as
    ''' parent, and "定额" as its property. Two component rows referencing the bill give two norm
    ''' rows.
    ''' </summary>
    Private Sub AddRepub_cpt_item_detail(ByVal qdno As String, ByVal deno As String, ByVal dename As String, ByVal dw As String)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select id ,pid from pub_cpt_item_detail where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)

        If g_db.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim pid As Integer

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            pid = DBOperationClass.GetNextDetailid()
            sqlstr = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("pid"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            g_db.SqlParameters.Add(deno)
            g_db.SqlParameters.Add(dename)
            g_db.SqlParameters.Add(dw)
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add("定额")
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add("")
            g_db.ExecSQLPara(sqlstr, True, "插入实例清单项目表不成功！", CommandType.Text)
        Next
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Does for pub_cpt_qdde_formula what AddRepub_cpt_item_detail does for the detail table, also
    ''' copying is_cs, with ids from DBOperationClass.GetNextFormalid.
    ''' </summary>
    Private Sub Addpub_cpt_qdde_formula(ByVal qdno As String, ByVal deno As String, ByVal dename As String, ByVal dw As String)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select id,pid ,is_cs from pub_cpt_qdde_formula where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)

        If g_db.QueryInterfacePara(sqlstr, ds, "") = False Then Exit Sub
        If ds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim pid As Integer
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            pid = DBOperationClass.GetNextFormalid()
            sqlstr = "insert into pub_cpt_qdde_formula values(?,?,?,?,?,?,?,?,?)"

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("pid"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("is_cs"))
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            g_db.SqlParameters.Add(deno)
            g_db.SqlParameters.Add(dename)
            g_db.SqlParameters.Add(dw)
            g_db.SqlParameters.Add("")
            g_db.SqlParameters.Add("")
            g_db.ExecSQLPara(sqlstr, True, "插入手工计算表不成功！", CommandType.Text)
        Next
        ds.Dispose()
        ds = Nothing
    End Sub


    ''' <summary>
    ''' Deletes a category and renumbers the rest 1..n in their existing order, so orderid stays
    ''' contiguous.
    ''' </summary>
    Private Sub DelPub_fb(ByVal id As Integer)
        Dim sqlstr As String = "Delete from pub_fb where id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sqlstr, True, "删除自定义清单类型表不成功！", CommandType.Text)
        UpdatePub_fbOrderid()
    End Sub
    ''' <summary>
    ''' Cascading removal of category pid: for each bill item it deletes that item's norms, features
    ''' and detail rows, then the bill items themselves, for both is_cs values because is_cs is not
    ''' filtered.
    ''' </summary>
    Private Sub DelRePub_qdk(ByVal pid As Integer)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select qd_no,is_cs from pub_qdk where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共请单库不成功！") = False Then Return
        If ds Is Nothing Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' is_cs is passed along because measure items (non-zero is_cs) link their detail rows
            ' by code instead of by row id.
            DelRePub_dek(CStr(ds.Tables(0).Rows(i)("qd_no")))
            DelResys_qd_xmtz2(CStr(ds.Tables(0).Rows(i)("qd_no")))
            DelRepub_cpt_item_detail(CStr(ds.Tables(0).Rows(i)("qd_no")), CInt(ds.Tables(0).Rows(i)("is_cs")))
        Next
        sqlstr = "Delete from pub_qdk where pid =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.ExecSQLPara(sqlstr, True, "删除公共清单库记录不成功！", CommandType.Text)
        ds.Dispose()
        ds = Nothing
    End Sub

    '删除分部子节点时删除手工计算式
    Private Sub Delpub_cpt_qdde_formula_byFb(ByVal pid As Integer)
        ' Removes every pub_cpt_qdde_formula row of category pid; DelRePub_qdk does not touch this
        ' table.
        Dim sqlstr As String = "delete from pub_cpt_qdde_formula where pid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.ExecSQLPara(sqlstr, True, "删除手工计算式不成功！", CommandType.Text)
    End Sub

    '删除公共定额库
    Private Sub DelRePub_dek(ByVal fxno As String)
        ' Removes all norms attached to one bill code.
        Dim sqlstr As String = "Delete from pub_dek where fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(sqlstr, True, "删除公共定额库记录不成功！", CommandType.Text)
    End Sub

    '删除公共项目特征表
    Private Sub DelResys_qd_xmtz2(ByVal fxno As String)
        ' Removes all features of one bill code.
        Dim sqlstr As String = "Delete from sys_qd_xmtz2 where fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(sqlstr, True, "删除公共定项目特征记录不成功！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Deletes the detail rows of a bill code. For is_cs 0 each row with that qd_no is deleted, and
    ''' then so are its children, whose parent_id is that row's id as text. For other is_cs values,
    ''' rows whose parent_id is the code itself are deleted.
    ''' </summary>
    Private Sub DelRepub_cpt_item_detail(ByVal qdno As String, ByVal is_cs As Integer)
        Dim ds As DataSet
        Dim sqlstr As String
        Dim itemId As Integer
        If is_cs = 0 Then
            '先查找清单部分
            ds = Nothing
            sqlstr = "select id from pub_cpt_item_detail where qd_no=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdno)
            If g_db.QueryInterfacePara(sqlstr, ds, "删除相关构件实例清单项目出错") = False Then Return
            If ds.Tables(0).Rows.Count <> 0 Then
                For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    itemId = CInt(ds.Tables(0).Rows(i)("id"))
                    sqlstr = "delete from pub_cpt_item_detail where id=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(itemId)
                    ' Children are removed only if deleting their parent reported success, so a
                    ' failed parent delete keeps its children.
                    If g_db.ExecSQLPara(sqlstr, True, "删除构件实例计算项目失败！", CommandType.Text) Then
                        sqlstr = "delete from pub_cpt_item_detail where parent_id=?"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(CStr(itemId))
                        g_db.ExecSQLPara(sqlstr, True, "删除构件实例计算项目失败", CommandType.Text)
                    End If
                Next
            End If
            ds.Dispose()
            ds = Nothing
        Else
            sqlstr = "delete from pub_cpt_item_detail where parent_id=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdno)
            g_db.ExecSQLPara(sqlstr, True, "删除构件实例计算项目失败！", CommandType.Text)
        End If
    End Sub

    '删除公共清单 删除计算式
    Private Sub DelPub_qdk(ByVal qdno As String)
        ' Deletes bill code qdno and renumbers its category 1..n. pid and is_cs are read first
        ' because the rows are gone after the delete.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String
        Dim iscs As Integer
        Dim pid As Integer
        sqlstr = "select pid ,is_cs from pub_qdk where qd_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单库出错！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        pid = CInt(ds.Tables(0).Rows(0)("pid"))
        iscs = CInt(ds.Tables(0).Rows(0)("is_cs"))
        sqlstr = "delete from pub_qdk where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(sqlstr, True, "删除公共清单库记录出错！", CommandType.Text)

        UpdatePub_qdkOrderid(pid, iscs) '更新公共清单序号
        ds.Dispose()
        ds = Nothing
    End Sub

    '删除公共清单时 删除手动计算式
    Private Sub Delpub_cpt_qdde_formula(ByVal qdno As String)
        ' Deletes pub_cpt_formula rows of a bill code together with their children. The ids are
        ' read before anything is deleted, so children can still be found after the first pass
        ' removes the parent rows.
        Dim sqlstr As String
        Dim ds As DataSet = Nothing
        sqlstr = "select id from pub_cpt_formula where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询手工计算式表失败！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        Dim id As Integer
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            id = CInt(ds.Tables(0).Rows(i)("id"))
            sqlstr = "Delete from pub_cpt_formula where qd_no =? or parent_id=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdno)
            g_db.SqlParameters.Add(CStr(id))
            g_db.ExecSQLPara(sqlstr, True, "手工计算式不成功！", CommandType.Text)
        Next
        ds.Dispose()
        ds = Nothing
    End Sub

    '删除公共定额库
    Private Sub DelPub_dek(ByVal deno As String, ByVal qdfxno As String)
        ' Deletes one norm from one bill item and renumbers that item's norms 1..n.
        Dim sqlstr As String = "delete from pub_dek where de_no=? and fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(deno)
        g_db.SqlParameters.Add(qdfxno)
        g_db.ExecSQLPara(sqlstr, True, "删除公共定额库记录不成功！", CommandType.Text)
        UpdatePub_dekOrderid(qdfxno)
    End Sub

    ''' <summary>
    ''' Removes detail rows of norm deno under bill qdno. With "清单" in mode 0 the norm rows hang
    ''' under each detail row id of the bill; otherwise they hang under the bill code text.
    ''' </summary>
    Private Sub DelRepub_cpt_item_detail(ByVal qdno As String, ByVal deno As String, ByVal desString As String)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = Nothing
        Dim id As Integer
        If desString = "清单" And Me.CalcModeFlag = 0 Then '首先删除清单下 定额计算项目
            sqlstr = "select id from pub_cpt_item_detail where qd_no=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdno)
            If g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例清单项目表库失败！") = False Then Return
            If ds.Tables(0).Rows.Count = 0 Then Return
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                id = CInt(ds.Tables(0).Rows(i)("id"))
                sqlstr = "Delete from pub_cpt_item_detail where qd_no =? and parent_id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(deno)
                g_db.SqlParameters.Add(id)
                g_db.ExecSQLPara(sqlstr, True, "删除构件实例清单项目不成功！", CommandType.Text)
            Next
            ds.Dispose()
            ds = Nothing
        Else
            sqlstr = "Delete from pub_cpt_item_detail where qd_no =? and parent_id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(deno)
            g_db.SqlParameters.Add(qdno)
            g_db.ExecSQLPara(sqlstr, True, "删除构件实例清单项目不成功！", CommandType.Text)
        End If


    End Sub
    '删除公共定额库相关手工计算式
    Private Sub Delpub_cpt_qdde_formula(ByVal qdno As String, ByVal deno As String)
        ' Removes norm deno's formula rows that sit under any formula row of bill qdno, matching
        ' the children by parent id.
        Dim sqlstr As String
        Dim ds As DataSet = Nothing
        Dim id As Integer
        sqlstr = "select id ,qd_no from pub_cpt_formula where qd_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询手工计算式失败！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            id = CInt(ds.Tables(0).Rows(i)("id"))
            sqlstr = "Delete from pub_cpt_formula where qd_no =? and parent_id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(deno)
            g_db.SqlParameters.Add(id)
            g_db.ExecSQLPara(sqlstr, True, "删除手工计算式定额不成功！", CommandType.Text)
        Next
    End Sub

    ''' <summary>
    ''' Captures the code before editing starts so CellEndEdit knows which rows to rename.
    ''' </summary>
    Private Sub grdQD_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs)
        Preqdno = CStr(grdqd.CurrentRow.Cells(2).Value) '获取编码
    End Sub
    ''' <summary>
    ''' Also captured on entering a cell, so Preqdno follows the current row even when no edit
    ''' begins.
    ''' </summary>
    Private Sub grdQD_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Preqdno = CStr(grdqd.CurrentRow.Cells(2).Value) '获取编码

    End Sub
    '清单节点修改
    Private Sub grdQD_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Applies an edit in grdqd to the database. Column 2 renames the code and relinks
        ' dependent rows, and columns 3 and 4 change the name or unit. An empty code is refused
        ' and the old code is put back.
        Dim coli As Integer
        Dim Newqdno As String = CStr(grdqd.CurrentRow.Cells(2).Value)
        If Newqdno Is Nothing OrElse Newqdno = "" Then
            MsgBox("清单编码不能为空")
            grdqd.CurrentRow.Cells(2).Value = Preqdno
            Return
        End If
        If grdqd.CurrentRow.Cells(3).Value Is Nothing Then
            grdqd.CurrentRow.Cells(3).Value = ""
        End If
        If grdqd.CurrentRow.Cells(4).Value Is Nothing Then
            grdqd.CurrentRow.Cells(4).Value = ""
        End If
        coli = grdqd.CurrentCell.ColumnIndex
        Dim qdid As Integer = CumQdId
        Dim qdna As String = ""
        Dim dw As String = ""
        Dim dataname As String
        Dim qdno As String
        Select Case coli
            Case 2
                ' id is the qd_id that the old code has in pub_qdk, 0 when it has none; the system
                ' record for that id supplies the name and unit below.
                If Preqdno = Newqdno Then Exit Sub
                Dim id As Integer = GetSys_qdkid(Preqdno)
                Dim patchqdno As String
                ' Code length picks the rule: lengths 7 and 12 keep the typed code when it is
                ' unused, while lengths 4 and 9, and any other length, get a three-digit suffix
                ' from GetPub_qdkNextqdno, e.g. "0101" with "0101001" present becomes "0101002".
                Select Case Newqdno.Length
                    Case 7, 12
                        dataname = Newqdno.Substring(0, Newqdno.Length - 3)
                        Dim hrs As DataSet = Nothing
                        GetSys_qdkReCord(id, hrs)
                        ' Without a system record for the old code, the row becomes custom:
                        ' CumQdId is used, the typed text gets a suffix, and the name and unit
                        ' stay as shown in the grid.
                        If hrs Is Nothing OrElse hrs.Tables(0).Rows.Count = 0 Then
                            qdid = CumQdId
                            qdno = Newqdno
                            patchqdno = GetPub_qdkNextqdno(qdno)
                            qdna = CStr(grdqd.CurrentRow.Cells(3).Value)
                            dw = CStr(grdqd.CurrentRow.Cells(4).Value)
                            grdqd.CurrentRow.Cells(2).Value = patchqdno
                        ElseIf Not IsRepeatQdno(Newqdno) Then
                            patchqdno = Newqdno
                            qdid = CInt(hrs.Tables(0).Rows(0)("qd_id"))
                            qdna = CStr(hrs.Tables(0).Rows(0)("qd_na"))
                            dw = CStr(hrs.Tables(0).Rows(0)("dw"))
                            grdqd.CurrentRow.Cells(2).Value = patchqdno
                            grdqd.CurrentRow.Cells(3).Value = qdna
                            grdqd.CurrentRow.Cells(4).Value = dw
                        Else
                            grdqd.CurrentRow.Cells(2).Value = Preqdno
                            MsgBox("清单编码重复！")
                            Exit Sub

                        End If
                    Case 4, 9
                        dataname = Newqdno
                        Dim hrs As DataSet = Nothing
                        GetSys_qdkReCord(id, hrs)
                        If hrs Is Nothing OrElse hrs.Tables(0).Rows.Count = 0 Then
                            qdno = Newqdno
                            patchqdno = GetPub_qdkNextqdno(qdno)
                            grdqd.CurrentRow.Cells(2).Value = patchqdno
                            qdid = CumQdId
                            qdna = CStr(grdqd.CurrentRow.Cells(3).Value)
                            dw = CStr(grdqd.CurrentRow.Cells(4).Value)
                        Else
                            qdno = Newqdno
                            patchqdno = GetPub_qdkNextqdno(qdno)
                            grdqd.CurrentRow.Cells(2).Value = patchqdno
                            qdid = CInt(hrs.Tables(0).Rows(0)("qd_id"))
                            qdna = CStr(hrs.Tables(0).Rows(0)("qd_na"))
                            dw = CStr(hrs.Tables(0).Rows(0)("dw"))

                            grdqd.CurrentRow.Cells(3).Value = qdna
                            grdqd.CurrentRow.Cells(4).Value = dw
                        End If


                    Case Else
                        qdno = Newqdno
                        patchqdno = GetPub_qdkNextqdno(qdno)
                        grdqd.CurrentRow.Cells(2).Value = patchqdno
                        qdid = CumQdId
                        qdna = CStr(grdqd.CurrentRow.Cells(3).Value)
                        dw = CStr(grdqd.CurrentRow.Cells(4).Value)
                End Select

                ' Every dependent table is matched on the old code Preqdno, and the new code is
                ' written into pub_qdk, the detail and formula rows, the norms' fx_no and the
                ' features' fx_no.
                UpdatePub_qdk(patchqdno, qdna, dw, qdid, Preqdno)
                Updatepub_cpt_item_detail(patchqdno, qdna, dw, Preqdno)
                Updatepub_cpt_qdde_formula(patchqdno, qdna, dw, Preqdno)
                UpdateRePub_dek(patchqdno, Preqdno) '更新分项中的Fxno
                UpdateReSys_qd_xmtz2(patchqdno, Preqdno) '更新分项中的Fxno

                ' The new code becomes the reference for any further edit on this row without
                ' re-entering it.
                Preqdno = patchqdno
            ' Name or unit edits keep the code; the same three tables are updated by Preqdno.
            Case 3, 4
                UpdatePub_qdk(CStr(grdqd.CurrentRow.Cells(3).Value), CStr(grdqd.CurrentRow.Cells(4).Value), Preqdno)
                Updatepub_cpt_item_detail(CStr(grdqd.CurrentRow.Cells(3).Value), CStr(grdqd.CurrentRow.Cells(4).Value), Preqdno)
                Updatepub_cpt_qdde_formula(CStr(grdqd.CurrentRow.Cells(3).Value), CStr(grdqd.CurrentRow.Cells(4).Value), Preqdno)
        End Select


    End Sub
    ''' <summary>
    ''' Renames one bill item and sets its name, unit and qd_id in one statement; Nothing for the
    ''' name or unit is stored as an empty string.
    ''' </summary>
    Private Sub UpdatePub_qdk(ByVal Newqdno As String, ByVal qdna As String, ByVal dw As String, ByVal qdid As Integer, ByVal qdno As String)
        Dim Sqlstr As String = "update pub_qdk set qd_no=? ,qd_na=? ,dw=? ,qd_id=? where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newqdno)
        If qdna Is Nothing Then
            qdna = ""
        End If
        g_db.SqlParameters.Add(CStr(qdna))
        If dw Is Nothing Then dw = ""
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qdid)
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(Sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub
    '更新公共清单库
    Private Sub UpdatePub_qdk(ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        ' Changes only the name and unit of the rows with code qdno.
        Dim Sqlstr As String = "update pub_qdk set qd_na=? ,dw=? where qd_no=?"
        g_db.SqlParameters.Clear()
        If qdna Is Nothing Then qdna = ""
        g_db.SqlParameters.Add(CStr(qdna))
        If dw Is Nothing Then dw = ""
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(Sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Renames the bill's own detail rows and skips rows marked "定额" (norm rows that reuse qd_no
    ''' for the norm code). Then it repoints children whose parent_id holds the old code text, as
    ''' measure items store it.
    ''' </summary>
    Private Sub Updatepub_cpt_item_detail(ByVal Newqdno As String, ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select id,property from pub_cpt_item_detail where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例项目表不成功！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If CStr(ds.Tables(0).Rows(i)("property")) = "定额" Then Continue For
            sqlstr = "update pub_cpt_item_detail set qd_no=? ,qd_name=? ,qd_dw=? where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Newqdno)
            g_db.SqlParameters.Add(qdna)
            g_db.SqlParameters.Add(dw)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            g_db.ExecSQLPara(sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text)
        Next
        sqlstr = "update pub_cpt_item_detail set parent_id =? where parent_id=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newqdno)
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text)
        ds.Dispose()
        ds = Nothing

    End Sub

    ''' <summary>
    ''' Name and unit version of the method above; norm rows and parent links are left as they are.
    ''' </summary>
    Private Sub Updatepub_cpt_item_detail(ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select id,property from pub_cpt_item_detail where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例项目表不成功！") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If CStr(ds.Tables(0).Rows(i)("property")) = "定额" Then Continue For
            sqlstr = "update pub_cpt_item_detail set qd_name=? ,qd_dw=? where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdna)
            g_db.SqlParameters.Add(dw)
            g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
            g_db.ExecSQLPara(sqlstr, True, "更新清单项目表随清单出错！", CommandType.Text)
        Next
        ds.Dispose()
        ds = Nothing

    End Sub

    ''' <summary>
    ''' Works on pub_cpt_formula: renames the bill's own rows (skipping "定额" rows), then moves rows
    ''' whose parent_qd_no was the old code over to the new code.
    ''' </summary>
    Private Sub Updatepub_cpt_qdde_formula(ByVal Newqdno As String, ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String
        sqlstr = "select id,property from pub_cpt_formula where qd_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询手工计算式表不成功！") = False Then Return
        If ds.Tables(0).Rows.Count <> 0 Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

                If CStr(ds.Tables(0).Rows(i)("property")) = "定额" Then Continue For
                sqlstr = "update pub_cpt_formula set qd_no=? ,qd_name=? ,qd_dw=? where id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Newqdno)
                g_db.SqlParameters.Add(qdna)
                g_db.SqlParameters.Add(dw)
                g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
                g_db.ExecSQLPara(sqlstr, True, "更新手工计算式表出错！", CommandType.Text)
            Next
        End If


        Dim pds As DataSet = Nothing
        sqlstr = "select id from pub_cpt_formula where parent_qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, pds, "查询手工计算式表不成功！") = False Then Return
        ' With no child rows the method returns here, after the bill's own rows were already
        ' renamed.
        If pds.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To pds.Tables(0).Rows.Count - 1

            sqlstr = "update pub_cpt_formula set  parent_qd_no=? where id=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Newqdno)
            g_db.SqlParameters.Add(pds.Tables(0).Rows(i)("id"))
            g_db.ExecSQLPara(sqlstr, True, "更新手计算式表出错！", CommandType.Text)

        Next
        pds.Dispose()
        pds = Nothing
        ds.Dispose()
        ds = Nothing


    End Sub
    ''' <summary>
    ''' Changes the name and unit of the bill's own pub_cpt_formula rows, skipping norm rows.
    ''' </summary>
    Private Sub Updatepub_cpt_qdde_formula(ByVal qdna As String, ByVal dw As String, ByVal qdno As String)
        Dim ds As DataSet = Nothing
        Dim sqlstr As String
        sqlstr = "select id,property from pub_cpt_formula where qd_no=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询手工计算式表不成功！") = False Then Return
        If ds.Tables(0).Rows.Count <> 0 Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If CStr(ds.Tables(0).Rows(i)("property")) = "定额" Then Continue For
                sqlstr = "update pub_cpt_formula set qd_name=? ,qd_dw=? where id=?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(qdna)
                g_db.SqlParameters.Add(dw)
                g_db.SqlParameters.Add(ds.Tables(0).Rows(i)("id"))
                g_db.ExecSQLPara(sqlstr, True, "更新手工计算式表出错！", CommandType.Text)
            Next
        End If
        ds.Dispose()
        ds = Nothing
    End Sub

    ''' <summary>
    ''' Moves every norm of the old bill code to the new one.
    ''' </summary>
    Private Sub UpdateRePub_dek(ByVal Newfxno As String, ByVal fxno As String)
        Dim Sqlstr As String = "update pub_dek set fx_no=? where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newfxno)
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(Sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Moves every feature row of the old bill code to the new one.
    ''' </summary>
    Private Sub UpdateReSys_qd_xmtz2(ByVal Newfxno As String, ByVal fxno As String)
        Dim Sqlstr As String = "update sys_qd_xmtz2 set fx_no=? where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newfxno)
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(Sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Both codes are captured because a pub_dek row is identified by the bill code (fx_no)
    ''' together with the norm code.
    ''' </summary>
    Private Sub grdDE_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs)
        Predeno = CStr(grdde.CurrentRow.Cells(2).Value)
        Preqdno = CStr(grdqd.CurrentRow.Cells(2).Value)
    End Sub

    '定额修改事件
    Private Sub grdDE_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Same capture on entering a cell, so the keys follow the current rows.
        Predeno = CStr(grdde.CurrentRow.Cells(2).Value)
        Preqdno = CStr(grdqd.CurrentRow.Cells(2).Value)
    End Sub

    ''' <summary>
    ''' Applies an edit in grdde. Column 2 renames the norm, taking its name and unit from sys_dek
    ''' when the typed code exists there; columns 3 and 4 change only the name or unit.
    ''' </summary>
    Private Sub grdDE_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If grdde.CurrentRow.Cells(2).Value Is Nothing OrElse CStr(grdde.CurrentRow.Cells(2).Value) = "" Then
            MsgBox("定额编码不能为空")
            grdde.CurrentRow.Cells(2).Value = Predeno
            Return
        End If
        If grdde.CurrentRow.Cells(3).Value Is Nothing Then
            grdde.CurrentRow.Cells(3).Value = ""
        End If
        If grdde.CurrentRow.Cells(4).Value Is Nothing Then
            grdde.CurrentRow.Cells(4).Value = ""
        End If
        Dim coli As Integer = grdde.CurrentCell.ColumnIndex
        Dim Newdeno As String = CStr(grdde.CurrentRow.Cells(2).Value)
        '暂时空值
        Dim dena As String = ""
        Dim dedw As String = ""
        Dim deid As String = ""

        Select Case coli
            Case 2
                If Newdeno = Predeno Then Exit Sub
                ' An unknown code keeps the grid's name and unit and is marked with CumDeId.
                If Getsys_dek(Newdeno, dena, dedw, deid) = False Then
                    dena = CStr(grdde.CurrentRow.Cells(3).Value)
                    deid = CStr(CumDeId)
                    dedw = CStr(grdde.CurrentRow.Cells(4).Value)
                End If
                ' The suffix is empty when no norm under this bill item starts with the typed
                ' code; otherwise "T" plus two digits, e.g. "1-2" and "1-2T01" present give
                ' "1-2T02".
                Dim suffmidaRio As String = CustomNextde_no(Newdeno, CStr(Me.grdqd.CurrentRow.Cells(2).Value))
                grdde.CurrentRow.Cells(2).Value = Newdeno & suffmidaRio
                grdde.CurrentRow.Cells(3).Value = dena
                grdde.CurrentRow.Cells(4).Value = dedw
                UpdatePub_dek(Newdeno & suffmidaRio, dena, dedw, deid, Preqdno, Predeno)
                Updatepub_cpt_item_detail_de(Newdeno & suffmidaRio, dena, dedw, Predeno, Preqdno)
                Updatepub_cpt_qdde_formula_de(Newdeno & suffmidaRio, dena, dedw, Predeno, CStr(grdqd.CurrentRow.Cells(2).Value))
                ' Later edits on this row match the stored, suffixed code.
                Predeno = Newdeno & suffmidaRio
            Case 3, 4
                dena = CStr(grdde.CurrentRow.Cells(3).Value)
                dedw = CStr(grdde.CurrentRow.Cells(4).Value)
                UpdatePub_dek(Predeno, dena, dedw, Preqdno, Predeno)
                Updatepub_cpt_item_detail_de(Predeno, dena, dedw, Predeno, Preqdno)
                Updatepub_cpt_qdde_formula_de(Predeno, dena, dedw, Predeno, CStr(grdqd.CurrentRow.Cells(2).Value))
        End Select
    End Sub
    ''' <summary>
    ''' Finds the first sys_dek row with code deno and returns its name, unit and id through the
    ''' ByRef arguments, which stay untouched when it returns False.
    ''' </summary>
    Private Function Getsys_dek(ByVal deno As String, ByRef dena As String, ByRef dedw As String, ByRef deid As String) As Boolean
        Dim sqlstr As String = "select de_na,de_dw ,de_id from sys_dek where de_no=? "
        Dim hrs As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(deno)
        If g_db.QueryInterfacePara(sqlstr, hrs, "查询构件实例项目表不成功！") = False Then Return False
        If hrs.Tables(0).Rows.Count = 0 Then Return False
        dena = CStr(hrs.Tables(0).Rows(0)("de_na"))
        dedw = CStr(hrs.Tables(0).Rows(0)("de_dw"))
        deid = CStr(hrs.Tables(0).Rows(0)("de_id"))
        Return True
    End Function

    ''' <summary>
    ''' Renames one norm of one bill item and sets its name, unit and id; de_id is passed as a
    ''' string parameter.
    ''' </summary>
    Private Sub UpdatePub_dek(ByVal newdeno As String, ByVal dena As String, ByVal dedw As String, ByVal deid As String, ByVal fxno As String, ByVal Predeno As String)
        Dim sqlstr As String = "update pub_dek set de_no=? ,de_na=?,de_dw=? ,de_id=? where fx_no=?  and de_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(newdeno)
        If dena Is Nothing Then dena = ""
        g_db.SqlParameters.Add(dena)
        If dedw Is Nothing Then dedw = ""
        g_db.SqlParameters.Add(dedw)
        g_db.SqlParameters.Add(deid)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(Predeno)
        If g_db.ExecSQLPara(sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text) = False Then Return
    End Sub
    '更新公共定额库
    Private Sub UpdatePub_dek(ByVal newdeno As String, ByVal dena As String, ByVal dedw As String, ByVal fxno As String, ByVal Predeno As String)
        ' Same update without de_id, used when only the name or unit changed.
        Dim sqlstr As String = "update pub_dek set de_no=? ,de_na=?,de_dw=?  where fx_no=?  and de_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(newdeno)
        If dena Is Nothing Then dena = ""
        g_db.SqlParameters.Add(dena)
        If dedw Is Nothing Then dedw = ""
        g_db.SqlParameters.Add(dedw)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(Predeno)
        If g_db.ExecSQLPara(sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text) = False Then Return
    End Sub


    ''' <summary>
    ''' Norm rows in pub_cpt_item_detail keep the norm code in qd_no and hang either under a "清单"
    ''' row's id or under the bill code text, so both kinds of parent are updated.
    ''' </summary>
    Private Sub Updatepub_cpt_item_detail_de(ByVal Newdeno As String, ByVal dena As String, ByVal dw As String, ByVal deno As String, ByVal fxno As String)
        Dim sqlstr As String = "select id from pub_cpt_item_detail where qd_no=? and property='清单' "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        Dim hrs As DataSet = Nothing
        If g_db.QueryInterfacePara(sqlstr, hrs, "查询构件实例项目表不成功！") = False Then Return
        If hrs.Tables(0).Rows.Count <> 0 Then
            For i As Integer = 0 To hrs.Tables(0).Rows.Count - 1
                sqlstr = "update pub_cpt_item_detail set qd_no=? ,qd_name=? ,qd_dw=? where parent_id=? and qd_no=? "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Newdeno)
                g_db.SqlParameters.Add(dena)
                g_db.SqlParameters.Add(dw)
                g_db.SqlParameters.Add(hrs.Tables(0).Rows(i)("id"))
                g_db.SqlParameters.Add(deno)
                g_db.ExecSQLPara(sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text)
            Next
        End If
        sqlstr = "update pub_cpt_item_detail set qd_no=? ,qd_name=? ,qd_dw=? where parent_id=? and qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newdeno)
        g_db.SqlParameters.Add(dena)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(deno)
        g_db.ExecSQLPara(sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text)

    End Sub

    ''' <summary>
    ''' In pub_cpt_formula the norm rows point to their bill through parent_qd_no, so matching that
    ''' and the old norm code is enough.
    ''' </summary>
    Private Sub Updatepub_cpt_qdde_formula_de(ByVal Newdeno As String, ByVal dena As String, ByVal dw As String, ByVal deno As String, ByVal qdno As String)
        Dim sqlstr As String = "update pub_cpt_formula set qd_no=? ,qd_name=? ,qd_dw=? where parent_qd_no=? and qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Newdeno)
        g_db.SqlParameters.Add(dena)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(deno)
        g_db.ExecSQLPara(sqlstr, True, "更新手工计算式表出错！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' An empty cell is stored as a single space; the row is found by fx_no (column 0) and stored
    ''' orderid (column 1).
    ''' </summary>
    Private Sub grdxmtz_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If IsNothing(grdXmtz.CurrentCell.Value) Then grdXmtz.CurrentCell.Value = " "
        Updatesys_qd_xmtz2(CStr(grdXmtz.CurrentRow.Cells(4).Value), CStr(grdXmtz.CurrentRow.Cells(3).Value), CStr(grdXmtz.CurrentRow.Cells(0).Value), CInt(grdXmtz.CurrentRow.Cells(1).Value))

    End Sub
    ''' <summary>
    ''' The key is fx_no plus orderid, so orderid must be unique within one bill code or several
    ''' features are overwritten at once.
    ''' </summary>
    Private Sub Updatesys_qd_xmtz2(ByVal tznr As String, ByVal tzna As String, ByVal fxno As String, ByVal orderid As Integer)
        Dim sqlstr As String = "update sys_qd_xmtz2 set tz_nr=? ,tz_na=? where fx_no=? and orderid=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(tznr)
        g_db.SqlParameters.Add(tzna)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sqlstr, True, "更新自定义清单类型表出错！", CommandType.Text)
    End Sub
    '插入类方法
    Private Sub BtnInsertqd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Inserts the selected system bill item after the current grdqd row, like the tree
        ' double-click, but without the unit dialog and feature copying; the unit is whatever the
        ' shared dw already holds.
        Dim qdid As Integer 'qdid清单编码
        Dim iscs As Integer '是否措施
        Dim hRs As DataSet
        Dim QdNo As String
        Dim orderid As Integer
        Dim curRowIndex As Integer 'rowid 行id

        If TreeViewQd.SelectedNode Is Nothing Then Exit Sub
        If TreeViewQd.SelectedNode.Nodes.Count > 0 Then Exit Sub

        If Me.grdZDY.CurrentRow Is Nothing Then Return

        curRowIndex = If(Me.grdqd.CurrentRow Is Nothing, -1, Me.grdqd.CurrentRow.Index)

        qdid = CInt(TreeViewQd.SelectedNode.Tag)
        hRs = Nothing
        GetSys_qdkReCord(qdid, hRs)
        If hRs Is Nothing Then Exit Sub
        If hRs.Tables Is Nothing Then Exit Sub
        If hRs.Tables(0).Rows.Count = 0 Then Exit Sub

        QdNo = GetPub_qdkNextqdno(CStr(hRs.Tables(0).Rows(0)("qd_no")))

        iscs = GetIscs()
        orderid = 0
        If Me.grdqd.CurrentRow Is Nothing Then
            orderid = 0
        Else
            ' The current row's stored orderid is the insert point: rows above it move up one and
            ' the new row takes orderid + 1.
            orderid = CInt(Me.grdqd.CurrentRow.Cells(0).Value)
        End If

        InsertPub_qdk(CInt(Me.grdZDY.CurrentRow.Cells(0).Value), CInt(hRs.Tables(0).Rows(0)("qd_id")), iscs, orderid)
        LoadPub_qdk() '加载此树节点下公共清单库的所有清单
        LoadPub_dek()


        LoadSys_qd_xmtz2() '加载公共项目特征

        Me.grdqd.CurrentCell = Me.grdqd.Rows(curRowIndex + 1).Cells(1)

    End Sub

    ''' <summary>
    ''' Inserts a blank placeholder bill item at orderid + 1 with CumQdId and a code built from the
    ''' CumQdNo prefix; the prefix plus "001" when no code starts with it. Later rows are not
    ''' shifted here.
    ''' </summary>
    Private Sub InsertPub_qdk(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        Dim pubqdid As Integer = CumQdId
        Dim QdNo As String
        QdNo = GetPub_qdkNextqdno(CumQdNo.Substring(0, 2))
        Dim sqlstr As String = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(pubqdid)
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(QdNo)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid + 1)
        g_db.ExecSQLPara(sqlstr, True, "保存公共清单库出错", CommandType.Text)

    End Sub

    ''' <summary>
    ''' Inserts a copy of system norm deid under bill fxno just after position orderid, after
    ''' shifting later rows. The stored code is the system code with suffix pre appended, and
    ''' item_id is written as 0.
    ''' </summary>
    Private Sub InsertPub_dek(ByVal fxno As String, ByVal deid As Integer, ByVal pre As String, ByVal orderid As Integer)
        UpdatePub_dekOrderid(fxno, orderid)
        Dim mirrorObj As DataSet = Nothing
        Dim deno As String

        GetSys_dekReCord(deid, mirrorObj)

        If mirrorObj Is Nothing Then Return
        If mirrorObj.Tables(0).Rows.Count = 0 Then Return

        deno = CStr(mirrorObj.Tables(0).Rows(0)("de_no"))

        Dim sqlstr As String = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("chapter_no"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("chapter"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("sector_no"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("sector"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("item_no"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("item"))
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("de_id"))
        g_db.SqlParameters.Add(deno & pre)
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("de_na"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("de_dw"))
        g_db.SqlParameters.Add(mirrorObj.Tables(0).Rows(0)("de_sx"))
        g_db.SqlParameters.Add(orderid + 1)
        g_db.ExecSQLPara(sqlstr, True, "保存公共定额库出错", CommandType.Text)

    End Sub

    '更新手工计算式表
    Private Sub Updatepub_cpt_formula(ByVal qdno As String, ByVal deno As String, ByVal dename As String, ByVal dedw As String)
        ' For each "清单" formula row of bill qdno, adds a norm child: the id is the table maximum
        ' plus 1, and the orderid is the next among that row's "定额" children, e.g. existing 1 and
        ' 2 give 3.
        Dim hrs As DataSet = Nothing
        Dim sqlstr As String = "select id,pid from pub_cpt_formula where qd_no =? and property='清单' "
        Dim orderid As Integer
        Dim formualID As Integer
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, hrs, "查询手工计算式出错") = False Then Return
        If hrs Is Nothing Then Return
        If hrs.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To hrs.Tables(0).Rows.Count - 1
            formualID = GetNextFormalid()
            orderid = GetNextFormaleQdDe_orderid(CInt(hrs.Tables(0).Rows(i)("id")))
            Insertpub_cpt_formula(formualID, CInt(hrs.Tables(0).Rows(i)("pid")), qdno, deno, dename, dedw, "定额", CStr(hrs.Tables(0).Rows(i)("id")), orderid, 0)

        Next

    End Sub

    ''' <summary>
    ''' The twelve values follow pub_cpt_formula's column order, not the argument order: id, pid,
    ''' code, name, unit, two blanks, property, is_cs, parent id, parent bill code, orderid.
    ''' </summary>
    Private Sub Insertpub_cpt_formula(ByVal id As Integer, ByVal pid As Integer, ByVal parentqdno As String, ByVal no As String, ByVal na As String, ByVal dw As String, ByVal proname As String, ByVal parentid As String, ByVal orderid As Integer, ByVal is_cs As Integer)
        Dim sqlstr As String = "insert into pub_cpt_formula values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(no)
        g_db.SqlParameters.Add(na)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(proname)
        g_db.SqlParameters.Add(is_cs)
        g_db.SqlParameters.Add(parentid)
        g_db.SqlParameters.Add(parentqdno)
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sqlstr, True, "插入手工计算式表不成功！", CommandType.Text)

    End Sub

    ''' <summary>
    ''' Next pub_cpt_formula id: maximum plus 1, or 1 when the table is empty or the query yields
    ''' nothing.
    ''' </summary>
    Private Function GetNextFormalid() As Integer
        Dim hrs As DataSet = Nothing
        Dim sqlstr As String = "select max(id) from pub_cpt_formula " '计算项
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlstr, hrs, "查询构件实例计算项目失败！")
        If hrs Is Nothing OrElse hrs.Tables Is Nothing OrElse hrs.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(hrs.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(hrs.Tables(0).Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' Next orderid among the "定额" children of one formula row; 1 when it has none.
    ''' </summary>
    Private Function GetNextFormaleQdDe_orderid(ByVal parent_id As Integer) As Integer
        Dim hrs As DataSet = Nothing
        Dim sqlstr As String = "select max(orderid) from pub_cpt_formula where parent_id=? and property='定额'" '计算项
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(parent_id)
        g_db.QueryInterfacePara(sqlstr, hrs, "查询构件实例计算项目失败！")
        If hrs Is Nothing OrElse hrs.Tables Is Nothing OrElse hrs.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(hrs.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(hrs.Tables(0).Rows(0)(0)) + 1
    End Function


    ''' <summary>
    ''' Adds norm deno under every pub_cpt_item_detail row of bill qdno, with a fresh id, the same
    ''' pid and the bill row's id as parent; with no such rows nothing is inserted.
    ''' </summary>
    Private Sub UpdateProCptItemDE(ByVal qdno As String, ByVal deno As String, ByVal dename As String, ByVal dedw As String)
        Dim desString As String = "定额"
        Dim insId As New ArrayList
        Dim CountId As New ArrayList
        GetInsidToQDid(qdno, insId, CountId)
        Dim id As Integer
        For j As Integer = 0 To insId.Count - 1
            id = DBOperationClass.GetNextDetailid()
            Insertpub_cpt_item_detail(id, CInt(insId(j)), CStr(CountId(j)), deno, dename, dedw, desString, "", "")
        Next
    End Sub

    ''' <summary>
    ''' Next id for ins_cpt_item_detail_add: 0 on a failed query, 1 for an empty table, else maximum
    ''' plus 1.
    ''' </summary>
    Private Function GetNextIns_cpt_item_detail_add() As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = ""
        sqlstr = "select max(id)  from ins_cpt_item_detail_add"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, ds, "查询构件实例附加尺寸不成功！") = False Then Return 0
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function
    ''' <summary>
    ''' The eleven values follow the table's column order: the count item goes before the property
    ''' sx, and "计算规则" is a fixed value in the tenth column.
    ''' </summary>
    Private Sub Insertpub_cpt_item_detail(ByVal id As Integer, ByVal pid As Integer, ByVal parentid As String, ByVal no As String, ByVal na As String, ByVal dw As String, ByVal sx As String, ByVal CountItem As String, ByVal CountSize As String)
        Dim sqlstr As String = "insert into pub_cpt_item_detail values(?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(parentid)
        g_db.SqlParameters.Add(no)
        g_db.SqlParameters.Add(na)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add(CountItem)
        g_db.SqlParameters.Add(sx)
        g_db.SqlParameters.Add(CountSize)
        g_db.SqlParameters.Add("计算规则")
        g_db.SqlParameters.Add("")
        g_db.ExecSQLPara(sqlstr, True, "插入实例清单项目表不成功！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Collects parallel lists: InsId[i] is the pid and CountId[i] the id of the same detail row.
    ''' InsId is cleared here, but CountId is not, so callers pass fresh lists.
    ''' </summary>
    Private Sub GetInsidToQDid(ByVal qdno As String, ByRef InsId As ArrayList, ByRef CountId As ArrayList)
        InsId.Clear()
        Dim sqlstr As String = "select pid,id from pub_cpt_item_detail where qd_no=?"
        Dim rs As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, rs, "查询公共计算项目出错！") = False Then Return
        If rs.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            InsId.Add(rs.Tables(0).Rows(i)("pid"))
            CountId.Add(rs.Tables(0).Rows(i)("id"))
        Next
    End Sub

    ''' <summary>
    ''' Inserts a blank placeholder norm under fxno at orderid + 1, after shifting later rows. The
    ''' chapter, sector and item numbers are fixed at 10000, the id is CumDeId, and the code is the
    ''' next global code for the CumDeNo prefix.
    ''' </summary>
    Private Sub InsertPub_dek(ByVal fxno As String, ByVal orderid As Integer)
        UpdatePub_dekOrderid(fxno, orderid)
        Dim deno As String
        Dim destype As Integer
        Dim sqlstr As String = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        destype = CumDeId
        deno = CustomNextde_no(CumDeNo.Substring(0, 1))
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(10000)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(10000)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(10000)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(10000)
        g_db.SqlParameters.Add(destype)
        g_db.SqlParameters.Add(deno)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid + 1)
        g_db.ExecSQLPara(sqlstr, True, "保存公共定额库出错", CommandType.Text)
    End Sub


    '定额编号的自动补全 根据输入的定额名字前两位自动添夹编号
    Private Function CustomNextde_no(ByVal pre As String) As String
        ' Next code for a custom norm across all of pub_dek: pre plus three digits. Only codes
        ' whose remainder after removing pre is three or more numeric characters count. Example:
        ' pre B with B001 and B004 present gives B005. No match, or a failed query, gives B001.
        Dim sqlstr As String = "select de_no from pub_dek where de_no like ?"
        Dim mirrorObj As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pre & "%")
        If g_db.QueryInterfacePara(sqlstr, mirrorObj, "查询公共定额出错！") = False Then Return pre & "001"
        If mirrorObj.Tables(0).Rows.Count = 0 Then Return pre & "001"
        If Convert.IsDBNull(mirrorObj.Tables(0).Rows(0)(0)) Then Return pre & "001"
        Dim number As Integer = 0
        Dim arraylist_num As New ArrayList
        Dim str As String
        For Each dr As DataRow In mirrorObj.Tables(0).Rows
            number = 0
            str = CStr(dr("de_no")).Replace(pre, "")
            If IsNumeric(str) AndAlso str.Length >= 3 Then
                number = CInt(str)
                arraylist_num.Add(number)
            End If
        Next
        If arraylist_num.Count = 0 Then Return pre & "001"
        Dim max As Integer = 0
        For i As Integer = 0 To arraylist_num.Count - 1
            If CInt(arraylist_num(i)) > max Then
                max = CInt(arraylist_num(i))
            End If
        Next
        max = max + 1
        If max < 10 Then
            Return pre & "00" & CStr(max)
        ElseIf max < 100 Then
            Return pre & "0" & CStr(max)
        Else
            Return pre & CStr(max)
        End If

    End Function

    ''' <summary>
    ''' Returns only a suffix for norm code pre under bill qdno, built from the codes there that
    ''' start with pre. A code equal to pre counts as 0, a remainder "T" plus two digits counts as
    ''' its number, and other remainders are ignored. Example: "1-1" and "1-1T03" give "T04".
    ''' </summary>
    Private Function CustomNextde_no(ByVal pre As String, ByVal qdno As String) As String
        Dim sqlstr As String = "select de_no from pub_dek where fx_no=? and de_no like ?"
        Dim mirrorObj As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(pre & "%")

        ' An empty result means no suffix is needed: the query failed or no norm under this bill
        ' starts with pre.
        If g_db.QueryInterfacePara(sqlstr, mirrorObj, "查询公共定额出错！") = False Then Return ""
        If mirrorObj.Tables(0).Rows.Count = 0 Then Return ""
        If Convert.IsDBNull(mirrorObj.Tables(0).Rows(0)(0)) Then Return ""
        Dim number As Integer = 0
        Dim arraylist_num As New ArrayList
        Dim str As String
        For Each dr As DataRow In mirrorObj.Tables(0).Rows
            number = 0
            str = CStr(dr("de_no")).Replace(pre, "")
            ' Replace removes pre wherever it occurs in the code, not only at the start.
            If str = "" Then
                arraylist_num.Add(0)
            Else
                If str.Length = 3 AndAlso str.Substring(0, 1) = "T" AndAlso IsNumeric(str.Substring(1, 2)) Then
                    number = CInt((str.Substring(1, 2)))
                Else
                    Continue For
                End If
                arraylist_num.Add(number)
            End If
        Next
        If arraylist_num.Count = 0 Then Return ""
        Dim max As Integer = 0
        For i As Integer = 0 To arraylist_num.Count - 1
            If CInt(arraylist_num(i)) > max Then
                max = CInt(arraylist_num(i))
            End If
        Next
        max = max + 1
        If max < 10 Then
            Return "T0" & CStr(max)

        Else
            Return "T" & CStr(max)
        End If

    End Function

    ''' <summary>
    ''' Renumbers all categories 1..n in their current orderid order, keyed by id.
    ''' </summary>
    Private Sub UpdatePub_fbOrderid()
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select id from pub_fb  order by orderid"
        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询分部名称出错！") Then Return
        If rs Is Nothing Then Return
        sqlstr = "update pub_fb set orderid=? where id=? "
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(rs.Tables(0).Rows(i)("id"))
            g_db.ExecSQLPara(sqlstr, True, "更新分部名称Orderid出错！", CommandType.Text)
        Next
    End Sub

    '更新公共清单库Orderid
    Private Sub UpdatePub_qdkOrderid(ByVal pid As Integer, ByVal iscs As Integer)
        ' Renumbers one category's bill items for one is_cs 1..n, keyed by qd_no; used after a
        ' delete to close the gap.
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select qd_no from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共清单库出错！") Then Return
        If rs Is Nothing Then Return
        sqlstr = "update pub_qdk set orderid=? where pid=? and is_cs=? and qd_no=?"
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(iscs)
            g_db.SqlParameters.Add(CStr(rs.Tables(0).Rows(i)("qd_no")))
            g_db.ExecSQLPara(sqlstr, True, "更新公共清单库Orderid出错！", CommandType.Text)
        Next
    End Sub
    ''' <summary>
    ''' Opens a slot after position orderid by adding 1 to every higher orderid, e.g. 1, 2, 3 with
    ''' orderid 2 becomes 1, 2, 4, so the new row can take 3. Rows are keyed by qd_no, so the order
    ''' of the updates does not matter.
    ''' </summary>
    Private Sub UpdatePub_qdkOrderid(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select orderid ,qd_no from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共清单库出错！") Then Return
        If rs Is Nothing Then Return
        sqlstr = "update pub_qdk set orderid=? where pid=? and is_cs=? and  qd_no=?"
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            If CInt(rs.Tables(0).Rows(i)(0)) > orderid Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(rs.Tables(0).Rows(i)("orderid")) + 1)
                g_db.SqlParameters.Add(pid)
                g_db.SqlParameters.Add(iscs)
                g_db.SqlParameters.Add(CStr(rs.Tables(0).Rows(i)("qd_no")))
                g_db.ExecSQLPara(sqlstr, True, "更新公共清单库Orderid出错！", CommandType.Text)
            End If
        Next
    End Sub

    '更新公共定额库Orderid
    Private Sub UpdatePub_dekOrderid(ByVal fxno As String)
        ' Renumbers one bill item's norms 1..n in orderid order, keyed by de_no.
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select de_no from pub_dek where fx_no=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共定额库出错！") Then Return
        If rs Is Nothing Then Return
        sqlstr = "update pub_dek set orderid=? where fx_no=? and de_no=?"
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(fxno)
            g_db.SqlParameters.Add(CStr(rs.Tables(0).Rows(i)("de_no")))
            g_db.ExecSQLPara(sqlstr, True, "更新公共定额库Orderid出错！", CommandType.Text)
        Next
    End Sub

    '更新公共定额库Orderid
    Private Sub UpdatePub_dekOrderid(ByVal fxno As String, ByVal orderid As Integer)
        ' Same opening as UpdatePub_qdkOrderid for norms: orderids above orderid move up one,
        ' keyed by de_no within fxno.
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select orderid ,de_no from pub_dek where fx_no=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共定额库出错！") Then Return
        If rs Is Nothing Then Return
        sqlstr = "update pub_dek set orderid=? where fx_no=? and de_no=?"
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            If CInt(rs.Tables(0).Rows(i)(0)) > orderid Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(rs.Tables(0).Rows(i)("orderid")) + 1)
                g_db.SqlParameters.Add(fxno)
                g_db.SqlParameters.Add(CStr(rs.Tables(0).Rows(i)("de_no")))
                g_db.ExecSQLPara(sqlstr, True, "更新公共定额库Orderid出错！", CommandType.Text)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only rows with islock 1, read while WELSAVIOLockClass.MyCheck is True, are cached, after their
    ''' qd_no and qd_na are replaced by WELSAVIOLockClass.DeCode output. Other rows are queried again on
    ''' every call. A cached DataSet is handed out as the same object each time, so whatever one
    ''' caller changes in it, later callers see. A qd_id with no row comes back as zero rows, not as
    ''' Nothing.
    ''' </summary>
    Private Sub GetSys_qdkReCord(ByVal qdid As Integer, ByRef ds As DataSet)
        ' Cache hits return the stored DataSet without querying, so a record decoded once keeps
        ' its decoded values for the life of this instance.
        If jmqdkCol.Contains(CStr(qdid)) Then
            ds = CType(jmqdkCol.Item(CStr(qdid)), DataSet)
            Return
        End If
        ds = Nothing
        Dim sqlstr As String = Nothing
        sqlstr = "select * from sys_qdk where qd_id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdid)

        g_db.QueryInterfacePara(sqlstr, ds, "")
        If ds Is Nothing Then Return
        ' Decoding and caching happen only when exactly one row is returned; other counts are
        ' handed back unchanged.
        If ds.Tables(0).Rows.Count = 1 Then
            Dim lockflag As Integer = CInt(ds.Tables(0).Rows(0)("islock"))
            If lockflag = 1 Then
                If WELSAVIOLockClass.MyCheck = True Then
                    Try
                        Dim mqdno As String
                        Dim mqdna As String
                        Dim Eqdno As String
                        Dim Eqdna As String
                        Eqdno = CStr(ds.Tables(0).Rows(0)("qd_no"))
                        Eqdna = CStr(ds.Tables(0).Rows(0)("qd_na"))
                        mqdno = ""
                        mqdna = ""
                        WELSAVIOLockClass.DeCode(Eqdno, mqdno)
                        WELSAVIOLockClass.DeCode(Eqdna, mqdna)
                        ds.Tables(0).Rows(0)("qd_no") = mqdno
                        ds.Tables(0).Rows(0)("qd_na") = mqdna

                        ' The DataSet is cached only after both fields were replaced; if DeCode
                        ' throws, the exception is swallowed and the record is not cached.
                        jmqdkCol.Add(ds, CStr(qdid))
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If

    End Sub
    '通过清单编码获取项目特征名称
    Private Sub GetXmtzna(ByVal qdno As String, ByRef na() As String)
        ' Returns the distinct, non-null feature names of system code qdno, growing the array by
        ' one per name; na stays Nothing when there are none.
        na = Nothing
        Dim hrs As DataSet = Nothing
        Dim sqlstr As String = Nothing
        sqlstr = "select  distinct tz_na from sys_qd_xmtz where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        g_db.QueryInterfacePara(sqlstr, hrs, "")
        If hrs.Tables(0).Rows.Count = 0 Then Return
        For i As Integer = 0 To hrs.Tables(0).Rows.Count - 1
            If Convert.IsDBNull(hrs.Tables(0).Rows(i)("tz_na")) Then Continue For
            If na Is Nothing Then
                ReDim na(0)
            Else
                ReDim Preserve na(na.Length)
            End If
            na(na.Length - 1) = CStr(hrs.Tables(0).Rows(i)("tz_na"))
        Next

    End Sub
    '通过特征名称找到相关信息
    Private Sub GetSys_qd_xmtzReCord(ByVal qdno As String, ByVal tzna As String, ByRef ds As DataSet)
        ' Resolves a public code to its system feature rows: pub_qdk gives qd_id, GetSys_qdkReCord
        ' gives the system code (decoded when locked), and sys_qd_xmtz is then filtered by that
        ' code and the feature name. ds stays Nothing when a step finds nothing.
        ds = Nothing
        Dim mqdno As String
        Dim qdid As Integer
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select qd_id from pub_qdk where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sqlstr, rs, "查询公共清单库出错！") = False Then Return
        If rs.Tables(0).Rows.Count = 0 Then Return
        qdid = CInt(rs.Tables(0).Rows(0)(0))
        rs = Nothing
        GetSys_qdkReCord(qdid, rs)
        If rs Is Nothing Then Return
        If rs.Tables(0).Rows.Count = 0 Then Return
        mqdno = CStr(rs.Tables(0).Rows(0)("qd_no"))
        sqlstr = "select * from sys_qd_xmtz where fx_no=? and tz_na=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(mqdno)
        g_db.SqlParameters.Add(tzna)
        g_db.QueryInterfacePara(sqlstr, ds, "")
    End Sub

    ''' <summary>
    ''' Norm counterpart of GetSys_qdkReCord: locked rows read while WELSAVIOLockClass.MyCheck is
    ''' True get de_no and de_na decoded and are cached in jmdekCol by de_id. The cached DataSet is
    ''' shared by all callers, and other rows are queried again each time.
    ''' </summary>
    Private Sub GetSys_dekReCord(ByVal deid As Integer, ByRef ds As DataSet)
        If jmdekCol.Contains(CStr(deid)) Then
            ds = CType(jmdekCol.Item(CStr(deid)), DataSet)
            Return
        End If
        ds = Nothing
        Dim sqlstr As String = Nothing
        sqlstr = "select * from sys_dek where de_id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(deid)

        g_db.QueryInterfacePara(sqlstr, ds, "")
        If ds Is Nothing Then Return


        If ds.Tables(0).Rows.Count = 1 Then
            Dim lockflag As Integer = CInt(ds.Tables(0).Rows(0)("islock"))
            If lockflag = 1 Then
                If WELSAVIOLockClass.MyCheck = True Then
                    Try
                        Dim mdeno As String
                        Dim mdena As String
                        Dim Edeno As String
                        Dim Edena As String
                        Edeno = CStr(ds.Tables(0).Rows(0)("de_no"))
                        Edena = CStr(ds.Tables(0).Rows(0)("de_na"))
                        mdeno = ""
                        mdena = ""
                        WELSAVIOLockClass.DeCode(Edeno, mdeno)
                        WELSAVIOLockClass.DeCode(Edena, mdena)
                        ds.Tables(0).Rows(0)("de_no") = mdeno
                        ds.Tables(0).Rows(0)("de_na") = mdena

                        jmdekCol.Add(ds, CStr(deid))
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' qd_id of a public code, 0 when the query fails or the code is unknown.
    ''' </summary>
    Private Function GetSys_qdkid(ByVal pubqdno As String) As Integer
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select qd_id from pub_qdk where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pubqdno)
        If g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单库出错！") = False Then Return 0
        If ds.Tables(0).Rows.Count = 0 Then Return 0
        Return CInt(ds.Tables(0).Rows(0)(0))
    End Function

    '获取自定义清单类型表下一个序号
    Private Function GetPub_fbNextid() As Integer
        ' Next category id: maximum plus 1, or 1 for an empty table.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select max(id) from pub_fb "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlstr, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    '获取自定义清单类型表下一个Orderd
    Private Function GetPub_fbNextOrderid() As Integer
        ' Next category orderid: maximum plus 1, or 1 for an empty table.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select max(orderid) from pub_fb "
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sqlstr, ds, "查询自定义清单类型表不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    '获取公共清单库Orderid
    Private Function GetPub_qdkNextOrderid(ByVal pid As Integer, ByVal iscs As Integer) As Integer
        ' Next orderid within one category and is_cs, used to append at the end; 1 when the
        ' category has no rows.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select max(orderid) from pub_qdk  where pid=? and is_cs=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单库不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    '获取公共定额库Orderid
    Private Function GetPub_dekNextOrderid(ByVal fxno As String) As Integer
        ' Next orderid among one bill item's norms; 1 when it has none.
        Dim ds As DataSet = Nothing
        Dim sqlstr As String = "select max(orderid) from pub_dek where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.QueryInterfacePara(sqlstr, ds, "查询公共清单库不成功！")
        If Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(ds.Tables(0).Rows(0)(0)) + 1
    End Function

    '查询此时是插入清单项目量还是措施项目
    Private Function GetIscs() As Integer
        ' 1 when the tab named "Tabcsxmqd" is selected, 0 for any other tab.
        If tabCtr.SelectedTab.Name = "Tabcsxmqd" Then
            Return 1
        Else
            Return 0
        End If
    End Function

    '获取公共清单编码
    Private Function GetPub_qdkNextqdno(ByVal pre As String) As String

        ' Next public code for prefix pre: "" when the query fails, pre plus "001" when no code
        ' starts with pre, otherwise pre plus GetsSuffix. LIKE treats % and _ in pre as wildcards,
        ' but GetsSuffix checks the prefix exactly.
        Dim rs As DataSet = Nothing

        Dim sqlstr As String
        sqlstr = "select qd_no from pub_qdk where qd_no like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pre & "%")

        Dim resu As Boolean = g_db.QueryInterfacePara(sqlstr, rs, "查询公共清单库失败！")
        If resu = False Then Return ""
        Dim sing(-1) As String
        Dim Suffix As String
        If rs Is Nothing OrElse rs.Tables Is Nothing OrElse rs.Tables(0).Rows.Count = 0 Then Return pre & "001"
        ReDim sing(rs.Tables(0).Rows.Count - 1)
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            sing(i) = CStr(rs.Tables(0).Rows(i)(0))
        Next
        Suffix = GetsSuffix(pre, sing)
        Return pre & Suffix



    End Function
    '特殊编码的补全
    Private Function GetsSuffix(ByVal pre As String, ByVal Str() As String) As String
        ' Finds the largest exactly-three-digit number after the exact prefix and returns it plus
        ' 1, padded to three digits. Example: "0101001", "0101003" and "0101ABC" with pre "0101"
        ' give "004"; 999 gives "1000".
        Dim snum As Integer = 0
        Dim nmax As Integer = 0
        If Str Is Nothing Then Return "001"
        For i As Integer = 0 To Str.Length - 1
            If Str(i).Length > pre.Length AndAlso Str(i).Substring(0, pre.Length) = pre AndAlso IsNumeric(Str(i).Substring(pre.Length)) AndAlso Str(i).Substring(pre.Length).Length = 3 Then
                snum = CInt(Str(i).Substring(pre.Length))
                nmax = Math.Max(snum, nmax)
            End If
        Next
        nmax = nmax + 1
        If nmax < 10 Then
            Return "00" & CStr(nmax)
        ElseIf nmax < 100 Then
            Return "0" & CStr(nmax)
        Else
            Return CStr(nmax)
        End If
    End Function

    '判断公共清单编码是否重复
    Private Function IsRepeatQdno(ByVal qdno As String) As Boolean
        ' A blank code counts as a duplicate, and so does a failed query, so grdQD_CellEndEdit
        ' rejects the code in both cases. Otherwise every pub_qdk code is compared exactly.
        If Trim(qdno).Length = 0 Then Return True
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select qd_no from pub_qdk"
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sqlstr, rs, "查询公共清单库出错！") = False Then Return True
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then Return False
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            If CStr(rs.Tables(0).Rows(i)("qd_no")) = qdno Then Return True
        Next
        Return False
    End Function

    '判断公共定额编码是否重复
    Private Function IsRepeatDeno(ByVal deno As String, ByVal fxno As String) As Boolean
        ' Checks only the norms of bill fxno for an exact code match; a failed query counts as a
        ' duplicate.
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select de_no from pub_dek where fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If g_db.QueryInterfacePara(sqlstr, rs, "查询公共定额库出错！") = False Then Return True
        If rs.Tables(0).Rows.Count = 0 Then Return False
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then Return False
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            If CStr(rs.Tables(0).Rows(i)("de_no")) = deno Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Unit of system bill item qdid, read through the cache-aware GetSys_qdkReCord.
    ''' </summary>
    Private Function GetqdDW(ByVal qdid As Integer) As String
        Dim hrs As DataSet = Nothing
        GetSys_qdkReCord(qdid, hrs)
        Return CStr(hrs.Tables(0).Rows(0)("dw"))
    End Function

    ''' <summary>
    ''' Next feature orderid for a bill code: 0 on a failed query, 1 when it has none, else maximum
    ''' plus 1.
    ''' </summary>
    Private Function Getcmtz_NextOrderid(ByVal fxno As String) As Integer
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select max(orderid) from sys_qd_xmtz2 where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共项目特征不成功！") Then Return 0
        If rs Is Nothing OrElse rs.Tables Is Nothing OrElse rs.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(rs.Tables(0).Rows(0)(0)) + 1
    End Function

    ''' <summary>
    ''' tz_id of the feature at a given position of a bill code, -1 when the query fails or nothing
    ''' is there.
    ''' </summary>
    Private Function GetCurxmtzid(ByVal fx_no As String, ByVal orderid As Integer) As Integer
        Dim ds As New DataSet
        '首先获取是当前序号
        Dim strPara As String = "select tz_id from sys_qd_xmtz2 where orderid=? and fx_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(orderid)
        g_db.SqlParameters.Add(fx_no)
        If g_db.QueryInterfacePara(strPara, ds, "公共项目特征查询出错！") = False Then Return -1
        If ds.Tables(0).Rows.Count = 0 Then Return -1
        Return CInt(ds.Tables(0).Rows(0)("tz_id"))
    End Function

    '更新公共项目特征Orderid
    Private Sub UpdatePub_xmtzOrderid(ByVal fxno As String)
        ' Renumbers features 1..n keyed by old orderid. Going in ascending order, the new value i
        ' + 1 is never larger than the old one, so it cannot hit a row not yet renumbered: 2, 5, 9
        ' become 1, 2, 3. This holds when orderids are distinct.
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select orderid from sys_qd_xmtz2 where fx_no=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共定额库出错！") Then Return
        If rs Is Nothing Then Return
        sqlstr = "update sys_qd_xmtz2 set orderid=? where fx_no=? and orderid=?"
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(fxno)
            g_db.SqlParameters.Add(CInt(rs.Tables(0).Rows(i)(0)))
            g_db.ExecSQLPara(sqlstr, True, "更新公共定额库Orderid出错！", CommandType.Text)
        Next
    End Sub

    ''' <summary>
    ''' Inserts a user feature named "自定义特征" with a single-space value at position nextOrid; tz_id
    ''' is the code's maximum plus 1, so callers make room first with Updata_xmtz_orderid.
    ''' </summary>
    Private Sub InsertPub_xmtz(ByVal fxno As String, ByVal nextOrid As Integer)
        Dim sqlstr As String = "insert into sys_qd_xmtz2 values(?,?,?,?,?,?)"
        Dim tzid As Integer = Getcmtz_NextTzid(fxno)

        Dim istrname As Integer = nextOrid

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(tzid)
        g_db.SqlParameters.Add("自定义特征")
        g_db.SqlParameters.Add(" ")
        g_db.SqlParameters.Add(istrname)
        g_db.SqlParameters.Add(islook)
        If g_db.ExecSQLPara(sqlstr, True, "插入公共项目特征出错！", CommandType.Text) = False Then Return

    End Sub


    ''' <summary>
    ''' Next tz_id within one bill code: 0 on failure, 1 when the code has no features.
    ''' </summary>
    Private Function Getcmtz_NextTzid(ByVal fxno As String) As Integer
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select max(tz_id) from sys_qd_xmtz2 where fx_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共项目特征不成功！") Then Return 0
        If rs Is Nothing OrElse rs.Tables Is Nothing OrElse rs.Tables(0).Rows.Count = 0 Then Return 1
        If Convert.IsDBNull(rs.Tables(0).Rows(0)(0)) Then Return 1
        Return CInt(rs.Tables(0).Rows(0)(0)) + 1
    End Function

    '将插入序号之后的orderid加1
    Private Sub Updata_xmtz_orderid(ByVal fxno As String, ByVal curOrid As Integer)
        ' Moves features after curOrid up one, working from the highest down so that orderid + 1
        ' is already free: 3, 4, 5 after 2 become 4, 5, 6 via 5→6, 4→5, 3→4. Position curOrid + 1
        ' is then free.
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select orderid from sys_qd_xmtz2 where fx_no=? and orderid > ? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(curOrid)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共定额库出错！") Then Return
        If rs Is Nothing Then Return
        sqlstr = "update sys_qd_xmtz2 set orderid=? where fx_no=? and orderid=?"
        Dim preOrderid, nextOrderid As Integer
        For i As Integer = rs.Tables(0).Rows.Count - 1 To 0 Step -1
            preOrderid = CInt(rs.Tables(0).Rows(i)("orderid"))
            nextOrderid = CInt(rs.Tables(0).Rows(i)("orderid")) + 1
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(nextOrderid)
            g_db.SqlParameters.Add(fxno)
            g_db.SqlParameters.Add(preOrderid)
            g_db.ExecSQLPara(sqlstr, True, "更新公共定额库Orderid出错！", CommandType.Text)
        Next
    End Sub

    '更新定额序号
    Private Sub UpdateDEOrderid(ByVal fxno As String, ByVal deno As String, ByVal Orderid As Integer)
        ' Sets one norm's position directly; no other rows are shifted.
        Dim sqlstr As String = "update pub_dek set orderid=? where fx_no=? and de_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Orderid)
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(deno)
        g_db.ExecSQLPara(sqlstr, True, "更新定额序号出错！", CommandType.Text)
    End Sub

    '更新清单序号
    Private Sub UpdateQDOrderid(ByVal pid As Integer, ByVal iscs As Integer, ByVal qdno As String, ByVal Orderid As Integer)
        ' Sets one bill item's position within its category and is_cs; no other rows are shifted.
        Dim sqlstr As String = "update pub_qdk set orderid=? where pid=? and is_cs=? and qd_no=? "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(Orderid)
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add(qdno)
        g_db.ExecSQLPara(sqlstr, True, "更新清单序号出错！", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Returns True when sys_dek has at least one row; False when the query fails or the count is
    ''' 0.
    ''' </summary>
    Private Function PubdekDataIsNull() As Boolean
        Dim ds As New DataSet
        Dim sqlstr As String = "select count(*) from sys_dek "
        g_db.SqlParameters.Clear()

        If g_db.QueryInterfacePara(sqlstr, ds, "") = False Then Return False
        If ds.Tables(0).Rows.Count = 0 OrElse Convert.IsDBNull(ds.Tables(0).Rows(0)(0)) OrElse CLng(ds.Tables(0).Rows(0)(0)) = 0 Then Return False
        Return True
    End Function

    '更新公共清单库Orderid
    Private Sub UPdatePub_qdkOrderiDel(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        ' Closes the gap left by a removed row at orderid: every higher orderid drops by one, e.g.
        ' 4 and 5 become 3 and 4 after deleting 3.
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select orderid ,qd_no from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共清单库出错！") Then Return
        If rs Is Nothing Then Return
        sqlstr = "update pub_qdk set orderid=? where pid=? and is_cs=? and  qd_no=?"
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            If CInt(rs.Tables(0).Rows(i)(0)) > orderid Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(rs.Tables(0).Rows(i)("orderid")) - 1)
                g_db.SqlParameters.Add(pid)
                g_db.SqlParameters.Add(iscs)
                g_db.SqlParameters.Add(CStr(rs.Tables(0).Rows(i)("qd_no")))
                g_db.ExecSQLPara(sqlstr, True, "更新公共清单库Orderid出错！", CommandType.Text)
            End If
        Next
    End Sub
    '更新公共清单库Orderid
    Private Sub UPdatePub_qdkOrderiadd(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        ' Opens a slot at orderid itself: rows at orderid or above move up one, so the new row can
        ' take orderid.
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select orderid ,qd_no from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共清单库出错！") Then Return
        If rs Is Nothing Then Return
        If rs.Tables(0).Rows.Count = 0 Then Return
        sqlstr = "update pub_qdk set orderid=? where pid=? and is_cs=? and  qd_no=?"
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            If CInt(rs.Tables(0).Rows(i)(0)) >= orderid Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(rs.Tables(0).Rows(i)("orderid")) + 1)
                g_db.SqlParameters.Add(pid)
                g_db.SqlParameters.Add(iscs)
                g_db.SqlParameters.Add(CStr(rs.Tables(0).Rows(i)("qd_no")))
                g_db.ExecSQLPara(sqlstr, True, "更新公共清单库Orderid出错！", CommandType.Text)
            End If
        Next
        rs.Dispose()
        rs = Nothing
    End Sub
    '主要是解决复制增加的项问题
    Private Sub UPdatePub_qdkOrderiadd1(ByVal pid As Integer, ByVal iscs As Integer, ByVal orderid As Integer)
        ' Same as UPdatePub_qdkOrderiadd, but starting one lower: with orderid 5, rows 4, 5 and 6
        ' become 5, 6 and 7.
        Dim rs As DataSet = Nothing
        Dim sqlstr As String = "select orderid ,qd_no from pub_qdk where pid=? and is_cs=? order by orderid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        If Not g_db.QueryInterfacePara(sqlstr, rs, "查询公共清单库出错！") Then Return
        If rs Is Nothing Then Return
        If rs.Tables(0).Rows.Count = 0 Then Return
        sqlstr = "update pub_qdk set orderid=? where pid=? and is_cs=? and  qd_no=?"
        For i As Integer = 0 To rs.Tables(0).Rows.Count - 1
            If CInt(rs.Tables(0).Rows(i)(0)) >= orderid - 1 Then
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(CInt(rs.Tables(0).Rows(i)("orderid")) + 1)
                g_db.SqlParameters.Add(pid)
                g_db.SqlParameters.Add(iscs)
                g_db.SqlParameters.Add(CStr(rs.Tables(0).Rows(i)("qd_no")))
                g_db.ExecSQLPara(sqlstr, True, "更新公共清单库Orderid出错！", CommandType.Text)
            End If
        Next
        rs.Dispose()
        rs = Nothing
    End Sub


    ''' <summary>
    ''' Moves one bill item to category pid and position orderid; returns the command's success.
    ''' Other rows are not renumbered.
    ''' </summary>
    Private Function UpdatePub_qdk(ByVal pid As Integer, ByVal orderid As Integer, ByVal qd_no As String) As Boolean
        Dim sqlstr As String = "update pub_qdk set pid=? , orderid=?  where qd_no=? "

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(orderid)
        g_db.SqlParameters.Add(qd_no)

        If Not g_db.ExecSQLPara(sqlstr, True, "更新公共清单库Orderid出错！", CommandType.Text) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Moves a bill item's pub_cpt_qdde_formula rows to category pid. On the is_cs 0 tab, children
    ''' are found by the id of the first row for that code; on the measure tab they are found by the
    ''' code text in parent_id.
    ''' </summary>
    Private Sub Updatepub_cpt_qdde_formula(ByVal qd_no As String, ByVal pid As Integer)
        Dim rs As DataSet = Nothing
        Dim sqlstr As String
        If GetIscs() = 0 Then
            sqlstr = "select id from pub_cpt_qdde_formula where qd_no=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qd_no)
            If g_db.QueryInterfacePara(sqlstr, rs, "查询公共清单库出错！") = False Then Return
            If rs Is Nothing OrElse rs.Tables(0).Rows.Count = 0 Then Return

            sqlstr = "update pub_cpt_qdde_formula  set pid=? where qd_no=? or parent_id=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(qd_no)
            g_db.SqlParameters.Add(rs.Tables(0).Rows(0)("id"))
            g_db.ExecSQLPara(sqlstr, True, "手工计算式表出错", CommandType.Text)
            rs.Dispose()
            rs = Nothing
        Else
            sqlstr = "update pub_cpt_qdde_formula  set pid=? where qd_no=? or parent_id=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pid)
            g_db.SqlParameters.Add(qd_no)
            g_db.SqlParameters.Add(qd_no)
            g_db.ExecSQLPara(sqlstr, True, "手工计算式表出错", CommandType.Text)
        End If
    End Sub

End Class
