' Builds a tree of the underground diaphragm wall elements on the chosen level and fills the
' active tab page for whichever wall is selected. LoadTreeView reads the 地下连续墙 table and inserts a
' row with computed top elevations for each wall not yet stored. It also colours stored walls red
' when IsChangeWallHeigh reports a change. Selecting a node rewrites that wall's elevations,
' rebuilds three range lists and dispatches through TabControl1_SelectedIndexChanged to one
' LoadPage_ method. Node Tags hold element id strings, ComboBoxEdit1.Tag holds the level id, and
' g_db.SqlParameters must be cleared and refilled in placeholder order before each statement.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports RebarEngine
Imports RebarFunc
Imports SqlDbOperating

Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form
    Implements RebarEngine.IBExcutePro

    ''' <summary>
    ''' An empty ListWall means every element of class 地下连续墙 on the level in ComboBoxEdit1.Tag is
    ''' loaded instead.
    ''' </summary>
    Private Sub LoadTreeView(ListWall As List(Of Element))

        TreeView1.Nodes.Clear()
        ' Keyed by the ElementID column; only the keys are consulted here, and a duplicate
        ' ElementID row would make Add throw.
        Dim DicTable As New Dictionary(Of String, String)
        Dim BB As String = "
           select * from 地下连续墙
           "
        Dim Data As New DataSet
        g_db.QueryInterfacePara(BB, Data, "")
        If Data IsNot Nothing AndAlso Data.Tables.Count <> 0 AndAlso Data.Tables(0).Rows.Count <> 0 Then
            For Each Row As DataRow In Data.Tables(0).Rows
                Dim Str As String = CStr(Row("连梁")) & ";" & CStr(Row("跨号"))
                DicTable.Add(CStr(Row("ElementID")), Str)
            Next
        End If


        ' ComboBoxEdit1.Tag must convert to an Integer element id; if no level comes back the tree
        ' stays cleared and no page is loaded.
        Dim NewLevel As Level = doc.GetElement(New ElementId(CInt(ComboBoxEdit1.Tag)))

        If NewLevel Is Nothing Then
            Exit Sub
        End If

        If ListWall.Count = 0 Then
            ListWall = RevitLib.GetRevitElementClass.GetElementByClassName(doc, "地下连续墙", NewLevel).ToList()
        End If

        For i As Integer = 0 To ListWall.Count - 1

            Dim oWall As Element = ListWall(i)

            ' The node text is the wall name followed by its id in brackets, e.g. "Wall[123456]";
            ' the Tag keeps the bare id string that later handlers parse back with CInt.
            Dim Node As TreeNode = TreeView1.Nodes.Add(oWall.Name & "[" & oWall.Id.ToString & "]")
            Node.Tag = oWall.Id.ToString

            ' Walls already stored are only checked for a height change, while walls seen for the
            ' first time get a new row instead.
            If DicTable.ContainsKey(oWall.Id.ToString) Then
                If IsChangeWallHeigh(doc, oWall) Then
                    Node.ForeColor = System.Drawing.Color.Red
                End If
            Else
                Dim BHC As Double = 0
                Dim TMBHC As Double = 0
                Dim kj As New Microsoft.VisualBasic.Collection
                ' The shared colComponentProper collection is replaced with an empty one before
                ' each elevation calculation, the same as in TreeView1_AfterSelect.
                ElevationLib.MemoryProperDataClass.colComponentProper = kj
                Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, oWall, BHC, TMBHC)

                ' Parameters bind by position: the element id, then TMBHC into 板顶相对标高, then BHC
                ' into 板顶绝对标高.
                BB = "
                insert into 地下连续墙(ElementID,板顶相对标高,板顶绝对标高) valueS(?,?,?)
                "
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(oWall.Id.ToString, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(TMBHC, Nothing, Nothing, Nothing)
                g_db.SqlParameters.Add(BHC, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(BB, True, "", CommandType.Text)
            End If

        Next
        TreeView1.ExpandAll()
        ' Selecting the first node raises TreeView1_AfterSelect, which loads the page; with no
        ' nodes the page loader is called directly so its controls are reset.
        If TreeView1.Nodes.Count > 0 Then
            TreeView1.SelectedNode = TreeView1.Nodes(0)
        Else
            TabControl1_SelectedIndexChanged(Nothing, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' The arguments are never read, so callers pass Nothing; tabs whose text matches no case load
    ''' nothing, and wallCtrl is cleared in every case.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As TabControl, e As EventArgs)
        wallCtrl = Nothing
        Select Case TabControl1.SelectedTab.Text
            Case "基本设置"
                LoadPage_JBSZ()
            Case "上模扶壁柱"
                LoadPage_SPFBJ()
            Case "侧模扶壁柱"
                LoadPage_CZFBJ()
            Case "连梁"
                LoadPage_LJ()
            Case "坏边筋"
                LoadPage_HJJ()
            Case "其他钢筋"
                LoadPage_QTGJ()
        End Select
    End Sub

    ''' <summary>
    ''' CSH is set True while the fields are filled and reset to False only when a wall is found, so
    ''' the early exit leaves it True.
    ''' </summary>
    Private Sub LoadPage_JBSZ()
        CSH = True

        TextBox_GJMC.Text = Nothing
        TextBox_ZLXMC.Text = Nothing
        TextBox_GJLX.Text = Nothing
        ComboBoxEdit_BHC.Text = Nothing
        ComboBoxEdit_YTMBHC.Text = Nothing
        ComboBoxEdit_BTMBHC.Text = Nothing
        ComboBoxEdit_KZDJ.Text = Nothing
        ComboBoxEdit_HJLB.Text = Nothing
        ComboBoxEdit_TQDDJ.Text = Nothing
        PictureBox1.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(CalDoc.SysPath & "地下连续墙图片")
        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Dim pLevelIdStr As String = CStr(ComboBoxEdit1.Tag)
        Dim pLevel As Element = doc.GetElement(New ElementId(CInt(pLevelIdStr)))

        Dim WallRevitIdStr As String = CStr(TreeView1.SelectedNode.Tag)
        Dim WallRevit As Element = doc.GetElement(New ElementId(CInt(WallRevitIdStr)))
        TextBox_GJMC.Text = WallRevit.Name
        TextBox_ZLXMC.Text = "WarWall1"
        TextBox_GJLX.Text = "地下连续墙"
        ' The instance id comes from the wall and level ids; the property collection must contain
        ' the keys "1", "25", "26", "2", "3" and "4", because a missing key makes the Collection
        ' lookup throw.
        Dim InsID As Integer = RebarEngine.SqlRebarData.GetInsIdByRevitId(CInt(WallRevitIdStr), CInt(pLevelIdStr))

        Dim Col As Collection = RebarDbClass.GetNewProperCol(doc, WallRevit, InsID, WallRevit.Id.IntegerValue, CInt(pLevelIdStr))

        ComboBoxEdit_BHC.Text = CStr(Col("1"))

        ComboBoxEdit_YTMBHC.Text = CStr(Col("25"))
        ComboBoxEdit_BTMBHC.Text = CStr(Col("26"))
        ComboBoxEdit_KZDJ.Text = CStr(Col("2"))
        ComboBoxEdit_HJLB.Text = CStr(Col("3"))
        ComboBoxEdit_TQDDJ.Text = CStr(Col("4"))

        CSH = False
    End Sub

    ''' <summary>
    ''' The last stored row decides the segment selection and both spacing fields; with no rows the
    ''' spacings default to "1", LoadUnderWallPanel runs and the first default entry is chosen, and
    ''' either way the Leave handler is then called to apply the selection.
    ''' </summary>
    Private Sub LoadPage_SPFBJ()

        ComboBoxEdit_SPJDS.Properties.Items.Clear()
        ComboBoxEdit_SPJDS.Text = Nothing
        GridControl_SPFBJ.DataSource = Nothing

        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Dim WallRevit As Element = doc.GetElement(New ElementId(CInt(TreeView1.SelectedNode.Tag)))

        Dim BB = "
        select * from 地下连续墙_上模扶壁柱 where 父图元ID = ?
        "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(WallRevit.Id.ToString, Nothing, Nothing, Nothing)
        Dim Data As New DataSet
        g_db.QueryInterfacePara(BB, Data, "")

        ListSPJDS = GetDefaultList()

        For Each st As String In ListSPJDS
            ComboBoxEdit_SPJDS.Properties.Items.Add(st)
        Next


        If Data IsNot Nothing AndAlso Data.Tables.Count <> 0 AndAlso Data.Tables(0).Rows.Count <> 0 Then
            ' The query has no ORDER BY, so the last row is whatever the database returns last.
            Dim Str As Integer = CInt(Data.Tables(0).Rows(Data.Tables(0).Rows.Count - 1)("第几段"))
            ComboBoxEdit_SPJDS.Text = Str.ToString
            Dim ud As String = CStr(Data.Tables(0).Rows(Data.Tables(0).Rows.Count - 1)("首段起标距"))
            Dim dd As String = CStr(Data.Tables(0).Rows(Data.Tables(0).Rows.Count - 1)("间距"))
            ComboBoxEdit_SBQBJL.Text = ud
            ComboBoxEdit_XBQBJL.Text = dd
        Else
            ComboBoxEdit_XBQBJL.Text = "1"
            ComboBoxEdit_SBQBJL.Text = "1"
            Call LoadUnderWallPanel()
            ComboBoxEdit_SPJDS.Text = "原始数据加载组件"
        End If

        Call ComboBoxEdit_SPJDS_Leave(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Follows the same path as LoadPage_SPFBJ but without spacing fields.
    ''' </summary>
    Private Sub LoadPage_CZFBJ()

        ComboBoxEdit_CZJLX.Properties.Items.Clear()
        ComboBoxEdit_CZJLX.Text = Nothing
        GridControl_CZFBJ.DataSource = Nothing

        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Dim WallRevit As Element = doc.GetElement(New ElementId(CInt(TreeView1.SelectedNode.Tag)))

        Dim BB = "
        select * from 地下连续墙_侧模扶壁柱 where 父图元ID = ?
        "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(WallRevit.Id.ToString, Nothing, Nothing, Nothing)
        Dim Data As New DataSet
        g_db.QueryInterfacePara(BB, Data, "")
        ListCZJLX = GetDefaultList()

        For Each st As String In ListCZJLX
            ComboBoxEdit_CZJLX.Properties.Items.Add(st)
        Next

        If Data IsNot Nothing AndAlso Data.Tables.Count <> 0 AndAlso Data.Tables(0).Rows.Count <> 0 Then
            Dim Str As Integer = CInt(Data.Tables(0).Rows(Data.Tables(0).Rows.Count - 1)("第几段"))
            ComboBoxEdit_CZJLX.Text = Str.ToString
        Else
            Call LoadUnderWallPanel()
            ComboBoxEdit_CZJLX.Text = "原始数据加载组件"

        End If

        Call ComboBoxEdit_CZJLX_Leave(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Follows the same path as LoadPage_SPFBJ but without spacing fields, and an empty result does
    ''' not call LoadUnderWallPanel.
    ''' </summary>
    Private Sub LoadPage_LJ()
        ComboBoxEdit_LJDS.Properties.Items.Clear()
        ComboBoxEdit_LJDS.Text = Nothing
        GridControl_LJ.DataSource = Nothing
        PictureBox2.Image = ProjectXmlAndImge.DecryptClass.Decrypt_Img(CalDoc.SysPath & "地下连续墙连梁图片")
        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If

        Dim WallRevit As Element = doc.GetElement(New ElementId(CInt(TreeView1.SelectedNode.Tag)))

        Dim BB As String = "
        select * from 地下连续墙_连梁 where 父图元ID= ?

        "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(WallRevit.Id.ToString, Nothing, Nothing, Nothing)
        Dim Data As New DataSet
        g_db.QueryInterfacePara(BB, Data, "")

        ListLJDS = GetDefaultList()

        For Each st As String In ListLJDS
            ComboBoxEdit_LJDS.Properties.Items.Add(st)
        Next

        If Data IsNot Nothing AndAlso Data.Tables.Count <> 0 AndAlso Data.Tables(0).Rows.Count <> 0 Then
            Dim Str As Integer = CInt(Data.Tables(0).Rows(Data.Tables(0).Rows.Count - 1)("第几段"))
            ComboBoxEdit_LJDS.Text = Str.ToString
        Else
            ComboBoxEdit_LJDS.Text = "原始数据加载组件"
        End If

        Call ComboBoxEdit_LJDS_Leave(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' currType selects which rebar set RefreshImagePanel and RefreshMe show: 1 here, 2 in
    ''' LoadPage_QTGJ.
    ''' </summary>
    Private Sub LoadPage_HJJ()
        currType = 1
        Call RefreshImagePanel("坏边筋")
        Call RefreshMe()
    End Sub
    Private Sub LoadPage_QTGJ()
        currType = 2
        Call RefreshImagePanel("其他钢筋")
        Call RefreshMe()
    End Sub

    ''' <summary>
    ''' A new list is built on each call, so each page owns its copy; the first entry is the text
    ''' the pages fall back to when no rows are stored.
    ''' </summary>
    Private Function GetDefaultList() As List(Of String)
        Dim NewList As New List(Of String)

        NewList.Add("原始数据加载组件")
        NewList.Add("核心筒外墙主筋定位")
        NewList.Add("上部筋不变")
        NewList.Add("上部筋2分")
        NewList.Add("上部筋3分")

        Return NewList
    End Function

    ''' <summary>
    ''' Only nodes with a Tag are handled; the previous node gets its back colour restored and its
    ''' text set to black, so a red height-change mark disappears once another node is selected.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        If TreeView1.SelectedNode IsNot Nothing AndAlso TreeView1.SelectedNode.Tag IsNot Nothing Then

            TreeView1.SelectedNode.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Highlight)
            If LastNode IsNot Nothing Then
                LastNode.BackColor = TreeView1.BackColor
                LastNode.ForeColor = System.Drawing.Color.Black
            End If

            Dim NewElement As Element = doc.GetElement(New ElementId(CInt(TreeView1.SelectedNode.Tag)))

            Dim StrSQLCommand As String = ""

            ' A height change clears 连梁 and 跨号 in the main table and isChange in the side-column
            ' and coupling-beam tables for this wall.
            If IsChangeWallHeigh(doc, NewElement) Then
                StrSQLCommand = "update 地下连续墙 set 连梁='',跨号='' where elementID =?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(NewElement.Id.ToString, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(StrSQLCommand, True, "", CommandType.Text)

                StrSQLCommand = "update 地下连续墙_侧模扶壁柱 set isChange = '' where 父图元ID =?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(NewElement.Id.ToString, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(StrSQLCommand, True, "", CommandType.Text)

                StrSQLCommand = "update 地下连续墙_连梁 set isChange = '' where 父图元ID =?"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(NewElement.Id.ToString, Nothing, Nothing, Nothing)
                g_db.ExecSQLPara(StrSQLCommand, True, "", CommandType.Text)

            End If

            Dim ZBJ As Double = 0
            Dim ATOP As Double = 0
            Dim oCollection As New Collection
            ElevationLib.MemoryProperDataClass.colComponentProper = oCollection
            ' Elevations are recalculated on every selection, and the update binds ATOP to 板顶相对标高
            ' and ZBJ to 板顶绝对标高, in that order before the id.
            Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, NewElement, ZBJ, ATOP)
            StrSQLCommand = "update 地下连续墙 set 修改状态='' where elementID =?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(NewElement.Id.ToString, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(StrSQLCommand, True, "", CommandType.Text)

            StrSQLCommand = "
                update 地下连续墙 set 板顶相对标高=?,板顶绝对标高=? where elementID =?
                "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(ATOP, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(ZBJ, Nothing, Nothing, Nothing)
            g_db.SqlParameters.Add(NewElement.Id.ToString, Nothing, Nothing, Nothing)
            g_db.ExecSQLPara(StrSQLCommand, True, "", CommandType.Text)

            ComboBox_SPFBJ_BZFW.Items.Clear()
            ComboBox_CZFBJ_JSCD.Items.Clear()
            ComboBox_LJ_BZFW.Items.Clear()
            ' Values are divided by 1000 and shown to three decimals in the current culture; for
            ' example ZBJ 12000 and ATOP 3000 give "3.000;12.000", "3.000;7.500" and
            ' "7.500;12.000", meaning the full range, its lower half and its upper half.
            Dim zbjStr = FormatNumber(ZBJ / 1000, 3, TriState.True, TriState.UseDefault, TriState.UseDefault)
            Dim mbjStr = FormatNumber(ATOP / 1000, 3, TriState.True, TriState.UseDefault, TriState.UseDefault)
            Dim zmbjStr = FormatNumber((ZBJ + ATOP) / 2 / 1000, 3, TriState.True, TriState.UseDefault, TriState.UseDefault)
            Dim CSList As New List(Of String)
            CSList.Add(mbjStr & ";" & zbjStr)
            CSList.Add(mbjStr & ";" & zmbjStr)
            CSList.Add(zmbjStr & ";" & zbjStr)
            ComboBox_SPFBJ_BZFW.Items.AddRange(CSList)
            ComboBox_CZFBJ_JSCD.Items.AddRange(CSList)
            ComboBox_LJ_BZFW.Items.AddRange(CSList)

            ' The page is reloaded for the new wall before LastNode is recorded, so the next
            ' selection can restore this node's colours.
            TabControl1_SelectedIndexChanged(Nothing, Nothing)
            LastNode = TreeView1.SelectedNode
        End If
    End Sub

    ''' <summary>
    ''' A left double-click sets the mode to ShowCenter and hands Execute to RevitCommandManager
    ''' rather than calling it directly.
    ''' </summary>
    Private Sub TreeView1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TreeView1.MouseDoubleClick
        If e.Button = MouseButtons.Left Then
            NewUndergroundDiaphragmWallEnum = UndergroundDiaphragmWallEnum.ShowCenter
            RevitLib.RevitCommandManager.SendCommand(AddressOf Execute)
        End If
    End Sub

    ''' <summary>
    ''' The dialog gets this form and the document, and the current page is reloaded after it closes
    ''' so any changes it made appear.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim frm As ApplyOtherWallForm = New ApplyOtherWallForm
        frm.NewUndergroundDiaphragmWallForm = Me
        frm.doc = Me.doc
        frm.ShowDialog()
        TabControl1_SelectedIndexChanged(Nothing, Nothing)
    End Sub
End Class
