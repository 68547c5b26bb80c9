' Shows an online family library as a directory tree beside a paged grid of family tiles.
' Assigning TreeDirectoryData rebuilds the tree from a flat directory list, starting below
' RootDirectoryData, so RootDirectoryData must be set first. Each focus change, page button or
' search runs LoadFamilyInfo. It maps the directory to a folder under PubModule.DirectoryRoot,
' fetches one page from OnlineFamilyAPI, fills preview images from disk or by download, and builds
' UCtlFamilyInfoItem tiles whose events are passed out through this control's own events. Menu and
' admin actions change the server first, then update the in-memory list and reassign
' TreeDirectoryData to redraw.
Imports PeltaTia.FileHelpClass
Imports FENLALIO.Model.FiveDAPIModel

Public Class UCtlTreeFamilyList
    '自定义委托事件
    '族文件布置自定义委托事件
    Public Event LayoutFamilyEvent(Id As String, fileNamePath As String, userctl As UCtlFamilyInfoItem)
    '族文件下载自定义委托事件
    Public Event DownFamilyEvent(Id As String, fileNamePath As String, userctl As UCtlFamilyInfoItem)
    '创建族文件自定义委托事件
    Public Event CreateFamilyEvent(Id As String, fileNamePath As String, userctl As UCtlFamilyInfoItem)
    ' 显示族文件具体信息托事件
    Public Event ShowDetailPanel(data As FamilyLibraryFileInfo, map As Bitmap, name As String)

    ''' <summary>
    ''' 在线库操作API
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property OnlineFamilyAPI As FENLALIO.OnlineFamilyLibraryAPI
    ''' <summary>
    ''' 所有的目录
    ''' </summary>
    ''' <remarks></remarks>
    Private _treeDirectoryData As List(Of FENLALIO.Model.FiveDAPIModel.CategoryDirectoryInfo)
    ''' <summary>
    ''' Every assignment clears the tree and rebuilds it, even when the same list is assigned again.
    ''' The menu handlers below rely on this to redraw after editing the list in place. A Nothing or
    ''' empty list leaves the tree empty.
    ''' </summary>
    Public Property TreeDirectoryData() As List(Of FENLALIO.Model.FiveDAPIModel.CategoryDirectoryInfo)
        Get
            Return Me._treeDirectoryData
        End Get
        Set(ByVal value As List(Of FENLALIO.Model.FiveDAPIModel.CategoryDirectoryInfo))
            Me._treeDirectoryData = value
            trvDirectory.Nodes.Clear()
            If Me._treeDirectoryData IsNot Nothing AndAlso Me._treeDirectoryData.Count > 0 Then
                trvDirectory.DataMember = "Name"
                '' 遍历目录 加入到treeList
                InitTree(Me._treeDirectoryData)
            End If
        End Set
    End Property
    ''' <summary>
    ''' 根节点目录
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RootDirectoryData() As FENLALIO.Model.FiveDAPIModel.CategoryDirectoryInfo
    ''' <summary>
    ''' 查询名称
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FindName As String = ""
    ''' <summary>
    ''' 根节点目录绝对路径
    ''' </summary>
    ''' <param name="id"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DirPath(id As Guid?) As String
        ' Builds a backslash path from the topmost known ancestor down to the directory with this
        ' id. Example: Lib (no parent), then Doors (parent Lib), then Wood (parent Doors). Wood
        ' starts as "Wood", becomes "Doors\Wood", then "Lib\Doors\Wood". An id that is not in the
        ' list gives an empty string.
        Dim path = ""
        If TreeDirectoryData IsNot Nothing AndAlso TreeDirectoryData.Count > 0 Then
            Dim rootNode = TreeDirectoryData.Where(Function(x) x.ID = id).FirstOrDefault()
            If rootNode IsNot Nothing Then
                path = rootNode.Name
                If rootNode.ParentID.HasValue Then
                    Dim rootParentnode = TreeDirectoryData.Where(Function(x) x.ID = rootNode.ParentID).FirstOrDefault()
                    If rootParentnode IsNot Nothing Then
                        path = GetDirectPath(rootParentnode, path)
                    End If

                End If
            End If
        End If
        Return path
    End Function
    ''' <summary>
    ''' Prepends this record's name and walks up through ParentID until a record has no parent or
    ''' its parent is not in the list. The recursion has no depth limit, so the data must not
    ''' contain a ParentID cycle.
    ''' </summary>
    Private Function GetDirectPath(node As FENLALIO.Model.FiveDAPIModel.CategoryDirectoryInfo, path As String) As String
        path = $"{node.Name}\{path}"
        If node.ParentID.HasValue Then
            Dim parentnode = TreeDirectoryData.Where(Function(x) x.ID = node.ParentID).FirstOrDefault()
            If parentnode IsNot Nothing Then
                path = GetDirectPath(parentnode, path)
            End If
        End If
        Return path
    End Function
    ''' <summary>
    ''' 展开树图
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub sbtnExpansion_Click(sender As Object, e As EventArgs) Handles sbtnExpansion.Click
        Me.trvDirectory.ExpandAll()
    End Sub
    ''' <summary>
    ''' 收缩树图
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub sbtnCollapse_Click(sender As Object, e As EventArgs) Handles sbtnCollapse.Click

        ' With nothing focused, everything collapses. Otherwise only the top-level branches that
        ' do not contain the focused node collapse, so the selection stays visible.
        Dim selectNode = Me.trvDirectory.FocusedNode
        If (selectNode Is Nothing) Then
            Me.trvDirectory.CollapseAll()
            Exit Sub
        End If
        For Each rootnode As DevExpress.XtraTreeList.Nodes.TreeListNode In Me.trvDirectory.Nodes
            '一级层级收缩
            Dim bol = NodeCollapse(rootnode, selectNode.Tag)
            If Not bol Then
                rootnode.Collapse()
            End If
        Next
    End Sub
    '递归查找节点
    Private Function NodeCollapse(node As DevExpress.XtraTreeList.Nodes.TreeListNode, id As Guid?)
        Dim bol As Boolean = False
        ' Tag holds the directory ID that InitTree and AddNode store on each node.
        If (node.Tag = id) Then
            Return True
        Else
            For Each item In node.Nodes
                bol = NodeCollapse(item, id)
                If bol Then
                    Exit For
                End If
            Next
        End If
        Return bol
    End Function
    ''' <summary>
    ''' 遍历目录 加入到treeList
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitTree(list As List(Of FENLALIO.Model.FiveDAPIModel.CategoryDirectoryInfo))
        ' Without a root directory nothing is built, so the tree the setter just cleared stays
        ' empty.
        If (RootDirectoryData Is Nothing) Then
            Return
        End If
        ''查询根地址下一级子节点
        Dim rootNodeList = list.Where(Function(x) x.ParentID.HasValue AndAlso x.ParentID = RootDirectoryData.ID).OrderBy(Function(x) x.Sort)
        ''初始化树
        trvDirectory.BeginUpdate()
        ' Clearing happens inside BeginUpdate/EndUpdate, so the whole rebuild is drawn once.
        trvDirectory.ClearNodes()
        Dim treeRootnode As DevExpress.XtraTreeList.Nodes.TreeListNode
        ''添加根节点
        For Each rootnode In rootNodeList
            ''新建一个节点
            treeRootnode = trvDirectory.AppendNode(New String() {rootnode.Name}, -1)
            ' The directory ID stored here is what LoadFamilyInfo, NodeCollapse and the
            ' context-menu handlers read back to find the matching record.
            treeRootnode.Tag = rootnode.ID
            ' Children are ordered by Sort. The root directory itself gets no node; its direct
            ' children form the top level.
            Dim chilelist = list.Where(Function(x) x.ParentID.HasValue AndAlso x.ParentID = rootnode.ID).OrderBy(Function(x) x.Sort).ToList()
            If chilelist.Count > 0 Then
                AddNode(treeRootnode, chilelist)
            End If
        Next
        trvDirectory.EndUpdate()
        ' Loads tiles for whichever node is focused after the rebuild. LoadFamilyInfo returns
        ' early when no node is focused.
        LoadFamilyInfo()
        trvDirectory.ExpandAll()
    End Sub
    ''添加节点
    Private Sub AddNode(parentNode As DevExpress.XtraTreeList.Nodes.TreeListNode, list As List(Of FENLALIO.Model.FiveDAPIModel.CategoryDirectoryInfo))
        Dim treeParentnode As DevExpress.XtraTreeList.Nodes.TreeListNode
        For Each nodeinfo In list
            ''新建一个节点
            treeParentnode = trvDirectory.AppendNode(New String() {nodeinfo.Name}, parentNode)
            treeParentnode.Tag = nodeinfo.ID
            Dim chilelist = TreeDirectoryData.Where(Function(x) x.ParentID.HasValue AndAlso x.ParentID = nodeinfo.ID).OrderBy(Function(x) x.Sort).ToList()
            If chilelist.Count > 0 Then
                AddNode(treeParentnode, chilelist)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 选择目录 加载目录下的族文件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub trvDirectory_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles trvDirectory.FocusedNodeChanged
        ' A different directory has its own page count, so paging restarts at page 1.
        _pageIndex = 1
        LoadFamilyInfo()
    End Sub
    ''' <summary>
    ''' 加载族文件信息
    ''' </summary>
    ''' <param name="isFind">是否执行查询</param>
    ''' <remarks></remarks>
    Public Sub LoadFamilyInfo(Optional ByVal isFind As Boolean = False)
        ' With isFind the search covers the root directory using FindName, whatever is focused.
        ' Otherwise a focused node with a Tag and an API instance are required, and nothing
        ' changes when either is missing.
        Dim directoryId As Guid = Guid.Empty
        If isFind Then '执行模糊查询
            directoryId = RootDirectoryData.ID
        Else
            Dim n = trvDirectory.FocusedNode

            If (n Is Nothing) Then
                Exit Sub
            End If
            If (OnlineFamilyAPI Is Nothing OrElse n.Tag Is Nothing) Then
                Exit Sub
            End If
            directoryId = n.Tag
        End If
        Dim relativePath = DirPath(directoryId)
        Dim filepath = $"{PubModule.DirectoryRoot}\{relativePath}"
        ' The trailing backslash lets a folder equal to the root pass the check. A directory name
        ' that resolves outside the root, such as "..", stops the load and leaves the current
        ' tiles in place.
        If Not IsPathInside(PubModule.DirectoryRoot, $"{filepath}\") Then
            Exit Sub
        End If
        ' Called before any preview download writes into this folder.
        CreateDirectory(filepath)
        '分页查询
        Dim result = OnlineFamilyAPI.GetDirectoryFamilyLibraryFile(OnlineFamilyAPI.CurreOrgID, directoryId.ToString, FindName, _pageIndex, 18)
        ' The old tiles are copied into a list before Clear, because Clear only removes controls
        ' from the panel. Disposing them afterwards releases their bitmaps and their handlers into
        ' this control.
        Dim oldItems = Me.tablPnlFamilyItem.Controls.Cast(Of Control)().ToList()
        Me.tablPnlFamilyItem.Controls.Clear()
        For Each oldItem In oldItems
            oldItem.Dispose()
        Next
        ' When the query returns Nothing, the panel stays empty and _count keeps its previous
        ' value, yet the page label is still redrawn.
        If result IsNot Nothing Then
            ' The upper page limit is enforced in btnNextPage_Click, not by this Enabled state.
            btnNextPage.Enabled = True

            Dim i As Boolean = False
            For Each item In result.List
                Dim itemimge As Bitmap = Nothing
                '若布置面第一张布置面图不存在，默认图片
                If item.PictureAnnexFile Is Nothing Then
                    itemimge = My.Resources.下载
                Else
                    ' The image path is the folder plus the server's file name. Names that escape
                    ' the folder, such as "..\x.png", get the default picture instead.
                    Dim imagefileName = $"{filepath}\{item.PictureAnnexFile.Name}"
                    '布置面存在则加载，不存在则下载，下载失败时加载默认图片
                    If Not IsPathInside(filepath, imagefileName) Then
                        itemimge = My.Resources.下载
                    ElseIf IsDirectoryExistFileName(filepath, item.PictureAnnexFile.Name) Then
                        ' A Bitmap built from a file keeps that file open while it lives, so the
                        ' tile gets a copy and the file is closed at once.
                        Using fileImage As New Bitmap(imagefileName)
                            itemimge = New Bitmap(fileImage)
                        End Using
                    Else
                        ' A successful download is read back through the same copy-and-close
                        ' pattern. A failed download falls back to the default picture.
                        If OnlineFamilyAPI.DownloadFile(item.PictureAnnexFile.ID.ToString, imagefileName) Then
                            Using fileImage As New Bitmap(imagefileName)
                                itemimge = New Bitmap(fileImage)
                            End Using
                        Else
                            itemimge = My.Resources.下载
                        End If
                    End If
                End If

                Dim userctl = New UCtlFamilyInfoItem()
                ''需要下载的族文件目录
                Dim famFileName As String = ""
                ' famFileName stays empty when there is no annex file or its name would land
                ' outside the folder. An empty name also makes the IsShowBtnLoad argument False.
                If item.AnnexFile IsNot Nothing AndAlso IsPathInside(filepath, $"{filepath}\{item.AnnexFile.Name}") Then
                    famFileName = $"{filepath}\{item.AnnexFile.Name}"
                End If
                userctl.m_data = item
                ' item.ID must have a value here; Value on an empty Nullable throws.
                userctl.Init(i, itemimge, item.Name, item.ID.Value.ToString, famFileName)
                userctl.SetEnble(True)
                '族文件是否已存在
                userctl.IsShowBtnLoad(item.AnnexFile IsNot Nothing AndAlso Not String.IsNullOrEmpty(famFileName) AndAlso IsDirectoryExistFileName(filepath, item.AnnexFile.Name))
                ' Each tile's handlers point at this control. They go away with the tile when the
                ' next load disposes it.
                AddHandler userctl.DownLoadEvent, AddressOf DownLoadFunc
                AddHandler userctl.LayoutFamilyEvent, AddressOf LayoutFamilyEventFun
                AddHandler userctl.ShowDetailPanel, AddressOf ShowDetailPanelFunc
                tablPnlFamilyItem.Controls.Add(userctl)
            Next
            ' _count is the server's total record count, not the number of tiles. The page label
            ' and the paging buttons are computed from it.
            _count = result.Count
        End If

        PageInfoShow()
    End Sub
    '族文件布置自定义委托事件
    Private Sub LayoutFamilyEventFun(Id As String, fileNamePath As String, userctl As UCtlFamilyInfoItem)
        ' A layout request from a tile is passed outward as CreateFamilyEvent with the same
        ' arguments.
        RaiseEvent CreateFamilyEvent(Id, fileNamePath, userctl)
    End Sub
    ''自定义事件-载入族文件属于自定义事件,通信层，实现逻辑在载入地方中实现
    Private Sub DownLoadFunc(Id As String, fileNamePath As String, userctl As UCtlFamilyInfoItem)
        ' The tile's Id is resolved to a downloadable file id. An empty result ends the handler
        ' with no message and no change to the tile.
        Dim fileId = OnlineFamilyAPI.GetFamilyLibraryFileByAnnexFileId(OnlineFamilyAPI.CurreOrgID, Id)
        If Not String.IsNullOrEmpty(fileId) Then
            ' A target path outside DirectoryRoot is treated like a failed download.
            If Not IsPathInside(PubModule.DirectoryRoot, fileNamePath) Then
                userctl.ShowLoad(True)
                MsgBox("载入族文件失败", , "提示")
                Exit Sub
            End If
            '是否重新下载
            If (userctl.isReload AndAlso IO.File.Exists(fileNamePath)) Then
                ' For a reload, the local copy is deleted before downloading, so a failed download
                ' leaves no local file.
                IO.File.Delete(fileNamePath)
            End If

            '下载
            If (Not OnlineFamilyAPI.DownloadFile(fileId, fileNamePath)) Then
                userctl.ShowLoad(True)
                MsgBox("载入族文件失败", , "提示")
                Exit Sub
            Else
                ' Listeners receive DownFamilyEvent before the tile is switched with
                ' ShowLoad(False).
                RaiseEvent DownFamilyEvent(Id, fileNamePath, userctl)
                userctl.ShowLoad(False)
            End If

        End If
    End Sub
    ''判断路径是否位于指定目录之下
    Private Shared Function IsPathInside(baseDir As String, path As String) As Boolean
        ' Both paths go through GetFullPath, which resolves "." and "..". The base gets exactly
        ' one trailing backslash, so "D:\Lib" does not match "D:\Library\a". "D:\Lib\A\..\..\x"
        ' becomes "D:\x" and fails. The comparison ignores case. Any exception from path parsing
        ' returns False.
        Try
            Dim fullBase = IO.Path.GetFullPath($"{baseDir}\").TrimEnd("\"c) & "\"
            Dim fullPath = IO.Path.GetFullPath(path)
            Return fullPath.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''显示详细信息事件
    Private Sub ShowDetailPanelFunc(data As FamilyLibraryFileInfo, map As Bitmap)
        ' The header is the parent's text, "-", and the focused node's text, or only the focused
        ' text at top level. A node must be focused when a tile raises this.
        Dim par = trvDirectory.FocusedNode.ParentNode
        Dim leftText = ""
        If par IsNot Nothing Then
            leftText = par.GetDisplayText(trvDirectory.FocusedColumn) + "-" + trvDirectory.FocusedValue
        Else
            leftText = trvDirectory.FocusedValue
        End If
        RaiseEvent ShowDetailPanel(data, map, leftText)
    End Sub
    ''' <summary>
    ''' Total records from the last successful query.
    ''' </summary>
    Private _count As Integer = 0
    ''' <summary>
    ''' Used only for page-count arithmetic. The query in LoadFamilyInfo passes 18 itself, so the
    ''' two must agree for page counts to match the pages shown.
    ''' </summary>
    Private _pageSize As Integer = 18
    ''' <summary>
    ''' One-based index of the page requested from the server.
    ''' </summary>
    Private _pageIndex As Integer = 1
    ''' <summary>
    ''' 分页显示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PageInfoShow()
        ' Example: 37 records gives Ceiling(37/18) = 3 pages. 0 records gives 0 pages, shown as
        ' "1/0页".
        Dim totalpage = CInt(Math.Ceiling(_count / _pageSize))
        lbPageInfo.Text = String.Format("{0}/{1}页，共{2}条记录，每页{3}条", _pageIndex, totalpage, _count, _pageSize)
    End Sub
    ''' <summary>
    ''' 获取对应的 path
    ''' </summary>
    ''' <param name="node">对应的节点</param>
    ''' <returns>地址</returns>
    ''' <remarks></remarks>
    Private Function GetDirectPath(node As DevExpress.XtraTreeList.Nodes.TreeListNode, path As String) As String
        ' Tree-node variant: prepends the node's first column value and walks up through
        ' ParentNode. It stops at a top-level node, so unlike the record variant the root
        ' directory's name is not included.
        path = $"{node(0)}\{path}"
        If node.ParentNode IsNot Nothing Then
            path = GetDirectPath(node.ParentNode, path)
        End If
        Return path
    End Function

    ''' <summary>
    ''' 上一页
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPreviousPage_Click(sender As Object, e As EventArgs) Handles btnPreviousPage.Click
        ' On page 1 the click is ignored.
        If _pageIndex - 1 <= 0 Then
            Exit Sub
        End If
        _pageIndex -= 1
        LoadFamilyInfo()
    End Sub
    ''' <summary>
    ''' 下一页
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNextPage_Click(sender As Object, e As EventArgs) Handles btnNextPage.Click
        ' Example: with 37 records and page 3, 3 + 1 > 3, so nothing happens. With 0 records the
        ' total is 0 and the page never advances.
        Dim total = CInt(Math.Ceiling(_count / _pageSize))
        If _pageIndex + 1 > total Then
            Exit Sub
        End If
        _pageIndex += 1
        LoadFamilyInfo()
    End Sub
    ''' <summary>
    ''' 跳转到指定页
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSkip_Click(sender As Object, e As EventArgs) Handles btnSkip.Click
        Dim pageIndex As Integer = 0
        ' The mask allows digits only. Empty text fails to parse and does nothing. A number
        ' outside the page count does nothing.
        If Not Integer.TryParse(txtSkip.Text, pageIndex) Then
            Return
        End If
        ' Math.Max(1, …) keeps page 1 reachable when there are no records and the page count is 0.
        If pageIndex < 1 OrElse pageIndex > Math.Max(1, CInt(Math.Ceiling(_count / _pageSize))) Then
            Return
        End If
        _pageIndex = pageIndex
        LoadFamilyInfo()
    End Sub
    ''' <summary>
    ''' 选择全部
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkAllSelect_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllSelect.CheckedChanged
        Dim userctl As UCtlFamilyInfoItem
        ' Only tiles on the current page are affected. Other pages are rebuilt unchecked when
        ' loaded.
        For Each itemctl In tablPnlFamilyItem.Controls
            userctl = TryCast(itemctl, UCtlFamilyInfoItem)
            If userctl IsNot Nothing Then
                userctl.chkSelect.Checked = chkAllSelect.Checked
            End If
        Next
    End Sub
    ''' <summary>
    ''' 更新族库分类
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnUpdateClass_Click(sender As Object, e As EventArgs) Handles btnUpdateClass.Click
        ' IDs come from tiles checked on the current page only.
        Dim lst = GetChkSelectIds()
        If lst.Count = 0 Then
            MsgBox("请选要修改目录的族", , "提示")
            Exit Sub
        End If

        Dim updateFrm = New UpdateDirFrm
        updateFrm.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        ' The target dialog is filled with the first 120 directories ordered by Sort.
        updateFrm.DirectoryList = OnlineFamilyAPI.GetCategoryDirectory(OnlineFamilyAPI.CurreOrgID, "", 1, 120, "Sort")
        If updateFrm.ShowDialog() = DialogResult.OK Then
            If updateFrm.TreeSelectDire IsNot Nothing Then '选择了文件夹
                Dim ids = String.Empty
                For Each item In lst
                    ' Builds a quoted, comma-joined list. Example: ids a and b give "'a','b',"
                    ' and, after the trailing comma is cut, "['a','b']" is sent.
                    ids = $"{ids}'{item}',"
                Next

                If Not String.IsNullOrWhiteSpace(ids) Then
                    ids = ids.Substring(0, ids.Length - 1)
                    If Not OnlineFamilyAPI.BatchUpdateCategoryIDFamilyLibraryFile(OnlineFamilyAPI.CurreOrgID, updateFrm.TreeSelectDire.ID.ToString, $"[{ids}]") Then
                        MsgBox("修改目录失败", , "提示")
                        Exit Sub
                    End If

                    '刷新数据
                    LoadFamilyInfo()
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' 获取全选的族Ids
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetChkSelectIds() As List(Of String)
        ' IDs follow the panel's control order.
        Dim lst = New List(Of String)
        Dim userctl As UCtlFamilyInfoItem
        For Each itemctl In tablPnlFamilyItem.Controls
            userctl = TryCast(itemctl, UCtlFamilyInfoItem)
            If userctl IsNot Nothing Then
                If userctl.chkSelect.Checked Then
                    lst.Add(userctl.GetId())
                End If
            End If
        Next
        Return lst
    End Function
    ''' <summary>
    ''' 删除族
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Confirmation is asked before selection is checked, so with nothing checked the user
        ' confirms and then sees the selection message.
        If MsgBox("是否确定删除？删除后将无法恢复。", MsgBoxStyle.OkCancel, "提示") = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        Dim userctl As UCtlFamilyInfoItem
        Dim lst = New List(Of String)
        Dim names = String.Empty
        ' Used only to detect an empty selection. Deletion walks the tiles again and calls the
        ' server once per checked tile.
        Dim lsIds = GetChkSelectIds()
        If lsIds.Count = 0 Then
            MsgBox("请先勾选族文件", , "提示")
            Exit Sub
        End If
        For Each itemctl In tablPnlFamilyItem.Controls
            userctl = TryCast(itemctl, UCtlFamilyInfoItem)
            If userctl IsNot Nothing Then
                If userctl.chkSelect.Checked Then
                    If Not OnlineFamilyAPI.DeleFamilyLibraryFile(OnlineFamilyAPI.CurreOrgID, userctl.GetId()) Then
                        names = $"{names}{userctl.familyName}、"
                    End If
                End If
            End If
        Next
        ' The list is reloaded only when every delete succeeded. Otherwise the failed names,
        ' joined with "、", are shown, and tiles already deleted on the server stay visible until
        ' the next load.
        If String.IsNullOrEmpty(names) Then
            LoadFamilyInfo()
        Else
            MsgBox($"删除失败 {names}", , "提示")
        End If
    End Sub
    ''' <summary>
    ''' 控制普通用户无法操作-设置用户权限
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub IsAdmin(isShow As Boolean)
        ' Hides the bulk-action controls. Removing the tree's context menu disables all directory
        ' editing. Passing True later does not put the menu back.
        chkAllSelect.Visible = isShow
        btnUpdateClass.Visible = isShow
        btnDelete.Visible = isShow
        If Not isShow Then
            trvDirectory.ContextMenuStrip = Nothing
        End If
    End Sub
    ''' <summary>
    ''' 重命名
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsrMnuNodeRename_Click(sender As Object, e As EventArgs) Handles tsrMnuNodeRename.Click
        Dim dirnameFrm = New DirNameAddOrEditFrm
        dirnameFrm.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        ' The name dialog comes before the focus check, so with nothing focused the entered name
        ' is discarded.
        If dirnameFrm.ShowDialog(Me) = DialogResult.OK Then
            Dim currentNode = trvDirectory.FocusedNode
            If currentNode Is Nothing Then
                Exit Sub
            End If
            If OnlineFamilyAPI.UpdateCategoryDirectory(OnlineFamilyAPI.CurreOrgID, currentNode.Tag.ToString(), dirnameFrm.DirName, String.Empty) Then
                ' The local record is renamed only after the server accepts the change. First
                ' throws if the Tag has no match, which the rebuild from this same list prevents.
                Dim currentData = TreeDirectoryData.First(Function(x) x.ID = currentNode.Tag)
                currentData.Name = dirnameFrm.DirName
                TreeDirectoryData = TreeDirectoryData
            Else
                MsgBox("重命名失败", , "提示")
            End If
        End If
    End Sub
    ''' <summary>
    ''' 节点-上移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsrMnuNodeMoveUp_Click(sender As Object, e As EventArgs) Handles tsrMnuNodeMoveUp.Click
        ' Moving up swaps Sort values with the previous sibling through two server calls. AndAlso
        ' skips the second call when the first fails. If only the second fails, the first update
        ' stays on the server while the local values are unchanged.
        Dim currentNode = trvDirectory.FocusedNode '当前节点
        If currentNode Is Nothing Then
            Exit Sub
        End If
        If currentNode.PrevNode IsNot Nothing Then
            Dim preData = TreeDirectoryData.First(Function(x) x.ID = currentNode.PrevNode.Tag)
            Dim currentData = TreeDirectoryData.First(Function(x) x.ID = currentNode.Tag)
            If OnlineFamilyAPI.UpdateSortCategoryDirectory(OnlineFamilyAPI.CurreOrgID, currentData.ID.ToString, preData.Sort) AndAlso OnlineFamilyAPI.UpdateSortCategoryDirectory(OnlineFamilyAPI.CurreOrgID, preData.ID.ToString, currentData.Sort) Then
                Dim temp = currentData.Sort
                currentData.Sort = preData.Sort
                preData.Sort = temp
                Dim lst = TreeDirectoryData
                ' Example: current Sort 5 and previous Sort 3 become 3 and 5. Re-sorting and
                ' reassigning rebuilds the tree in the new order.
                TreeDirectoryData = lst.OrderBy(Function(x) x.Sort).ToList()
            Else
                MsgBox("上一移节点失败", , "提示")
            End If
        End If
    End Sub
    ''' <summary>
    ''' 节点-下移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsrMnuNodeMoveDown_Click(sender As Object, e As EventArgs) Handles tsrMnuNodeMoveDown.Click
        ' Mirrors the move-up handler, swapping Sort with the next sibling.
        Dim currentNode = trvDirectory.FocusedNode '当前节点
        If currentNode Is Nothing Then
            Exit Sub
        End If
        If currentNode.NextNode IsNot Nothing Then
            Dim nextData = TreeDirectoryData.First(Function(x) x.ID = currentNode.NextNode.Tag)
            Dim currentData = TreeDirectoryData.First(Function(x) x.ID = currentNode.Tag)
            If OnlineFamilyAPI.UpdateSortCategoryDirectory(OnlineFamilyAPI.CurreOrgID, currentData.ID.ToString, nextData.Sort) AndAlso OnlineFamilyAPI.UpdateSortCategoryDirectory(OnlineFamilyAPI.CurreOrgID, nextData.ID.ToString, currentData.Sort) Then
                Dim temp = currentData.Sort
                currentData.Sort = nextData.Sort
                nextData.Sort = temp
                Dim lst = TreeDirectoryData
                TreeDirectoryData = lst.OrderBy(Function(x) x.Sort).ToList()
            Else
                MsgBox("下一移节点失败", , "提示")
            End If
        End If
    End Sub
    ''' <summary>
    ''' 节点-删除
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsrMnuDeleteNode_Click(sender As Object, e As EventArgs) Handles tsrMnuDeleteNode.Click
        Dim currentNode = trvDirectory.FocusedNode
        If currentNode Is Nothing Then
            Exit Sub
        End If
        If MsgBox("是否确定删除？删除后将无法恢复。", MsgBoxStyle.OkCancel, "提示") = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        ' Only the deleted record is removed from the local list. Records below it remain, but the
        ' rebuild never reaches them because their parent no longer exists.
        If OnlineFamilyAPI.DeleCategoryDirectory(OnlineFamilyAPI.CurreOrgID, currentNode.Tag.ToString()) Then
            Dim removeData = TreeDirectoryData.First(Function(x) x.ID = currentNode.Tag)
            TreeDirectoryData.Remove(removeData)
            ' Self-assignment runs the setter, which rebuilds the tree.
            TreeDirectoryData = TreeDirectoryData 'setter
        Else
            MsgBox("删除节点失败", , "提示")
        End If
    End Sub
    ''' <summary>
    ''' 节点-添加子节点
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsrMnuAddChildNode_Click(sender As Object, e As EventArgs) Handles tsrMnuAddChildNode.Click
        Dim dirnameFrm = New DirNameAddOrEditFrm
        dirnameFrm.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        If dirnameFrm.ShowDialog(Me) = DialogResult.OK Then
            Dim currentNode = trvDirectory.FocusedNode
            If currentNode Is Nothing Then
                Exit Sub
            End If

            ' The new directory is created under the focused node's ID, and the record the server
            ' returns is appended locally.
            Dim currentData = OnlineFamilyAPI.AddCategoryDirectory(OnlineFamilyAPI.CurreOrgID, dirnameFrm.DirName, currentNode.Tag.ToString())
            If currentData IsNot Nothing Then
                TreeDirectoryData.Add(currentData)
                TreeDirectoryData = TreeDirectoryData 'setter
            Else
                MsgBox("添加子节点失败", , "提示")
            End If
        End If
    End Sub
    ''' <summary>
    ''' 节点-添加父节点
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsrMnuAddParentNode_Click(sender As Object, e As EventArgs) Handles tsrMnuAddParentNode.Click
        Dim dirnameFrm = New DirNameAddOrEditFrm
        dirnameFrm.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        ' Creates a new top-level directory directly under RootDirectoryData. The dialog is owned
        ' by this control's parent.
        If dirnameFrm.ShowDialog(Me.Parent) = DialogResult.OK Then
            If RootDirectoryData Is Nothing Then
                Exit Sub
            End If
            Dim currentData = OnlineFamilyAPI.AddCategoryDirectory(OnlineFamilyAPI.CurreOrgID, dirnameFrm.DirName, RootDirectoryData.ID.ToString())
            If currentData IsNot Nothing Then
                TreeDirectoryData.Add(currentData)
                TreeDirectoryData = TreeDirectoryData 'setter
            Else
                MsgBox("添加父节点失败", , "提示")
            End If
        End If
    End Sub

    Private Sub UCtlTreeFamilyList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Centres the paging panel horizontally once, when the control loads.
        CenterCtr(panPage, True, False)
    End Sub
    ''' <summary>
    ''' Needs a parent. Example: parent width 800 and panel width 300 give x = 250. The result is
    ''' always True.
    ''' </summary>
    Private Function CenterCtr(ctr As Control, isLR As Boolean, isUD As Boolean) As Boolean
        Dim p = ctr.Parent

        Dim x = If(isLR, (p.Width - ctr.Width) / 2, ctr.Location.X)
        Dim y = If(isUD, (p.Height - ctr.Height) / 2, ctr.Location.Y)

        ctr.Location = New Drawing.Point(x, y)
        Return True
    End Function
End Class
