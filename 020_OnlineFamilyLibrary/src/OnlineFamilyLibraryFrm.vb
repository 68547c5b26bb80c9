' Drives a form for browsing, uploading, submitting and auditing family files held by an online
' library service reached through onlineFamilyAPI. InitData must run first: it exchanges the
' token, caches the flat category list and the department name, and wires paging, and most
' handlers rely on those fields. The browse tabs hand the cached category list to tree controls.
' The personal tab shows one server page of the user's files merged with listUncommitted, the
' locally picked files that exist only on this machine until submitted. Submitting moves items to
' the pending state on the server, and the audit page, attached only for one department, approves,
' rejects or deletes them.
Imports System.IO
Imports FENLALIO.Model.FiveDAPIModel

Public Class OnlineFamilyLibraryFrm
    Dim onlineFamilyAPI As FENLALIO.OnlineFamilyLibraryAPI
    ''' <summary>
    ''' Flat list of category nodes fetched once in InitData, where children point to parents
    ''' through ParentID and top-level nodes have no ParentID. It stays Nothing if InitData failed,
    ''' and several handlers test for that before doing anything.
    ''' </summary>
    Dim directoryList As List(Of FENLALIO.Model.FiveDAPIModel.CategoryDirectoryInfo)
    ''' <summary>
    ''' Files picked by the user but not yet sent to the server. Every server reload replaces the
    ''' personal list, so TabMyUpload appends these back so they are not lost.
    ''' </summary>
    Dim listUncommitted As New List(Of FamilyListItemModel) '未提交的数据
    ''' <summary>
    ''' Set from the phone argument of InitData and used as the user name when querying own uploads
    ''' and when stamping new ones.
    ''' </summary>
    Dim _userName As String
    Private _myhub As PropertyHub
    Private _myfile As PropertyFile
    Public m_version As String
    ''' <summary>
    ''' Compared against a fixed department name in TabControl1_SelectedIndexChanged to decide
    ''' whether the audit page is attached.
    ''' </summary>
    Dim departmentName As String '所属组织名称
    Dim _auditStatus As AuditStatusEnum = AuditStatusEnum.未审核
    ''' <summary>
    ''' 打开选择的上传文件
    ''' </summary>
    ''' <param name="files">文件路径数组</param>
    ''' <param name="frm">本窗体</param>
    Public Event UpLoadFileOpenFamilyFile(ByVal files() As String, ByVal frm As OnlineFamilyLibraryFrm)
    ''' <summary>
    ''' Category ID in string form, used to filter the personal list; empty means no category
    ''' filter.
    ''' </summary>
    Dim m_cmbCategoryValue As String = String.Empty
    ''' <summary>
    ''' Returns False when the token exchange fails, the token is judged invalid or any call throws,
    ''' leaving directoryList unset. On success it loads the current root tab, hooks paging of both
    ''' lists and detaches the audit page until the personal tab decides whether to show it.
    ''' </summary>
    Public Function InitData(tokenId As String, phone As String) As Boolean
        _userName = phone
        Try
            onlineFamilyAPI = LockClass.MemberLoginClass.GetOnlineFamilyLibraryAPI()
            If onlineFamilyAPI.ExchangeToken(tokenId, phone) Then
                If Not onlineFamilyAPI.IsTokenID Then '需要验证token有效性
                    Return False
                End If


                ' The category list is reused by the tree controls, by DirPath for every path
                ' label and by the recategorise dialog.
                directoryList = onlineFamilyAPI.GetCategoryDirectory(onlineFamilyAPI.CurreOrgID, "", 1, 120, "Sort")
                departmentName = onlineFamilyAPI.GetDepartmentName()

            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("初始获取数据失败，请联系管理员，添加组织", MsgBoxStyle.OkOnly, "提示")
            Return False
        End Try
        ' SelectedIndexChanged does not fire for the tab already selected at startup, so the
        ' handler is called directly; it needs directoryList, which is set above.
        tabcRootDirectory_SelectedIndexChanged(tabcRootDirectory, Nothing)
        '加载分页样式
        If Not uctlFamilyInfoList_Audit Is Nothing Then
            AddHandler uctlFamilyInfoList_Audit.PreviousPageEvent, AddressOf AuditPageEvent
            AddHandler uctlFamilyInfoList_Audit.NextPageEvent, AddressOf AuditPageEvent
        End If

        If Not uctlFamilyInfoList_My Is Nothing Then
            AddHandler uctlFamilyInfoList_My.PreviousPageEvent, AddressOf MyPageEvent
            AddHandler uctlFamilyInfoList_My.NextPageEvent, AddressOf MyPageEvent
        End If

        ' Detaching the page removes it from the tab strip; TabControl1_SelectedIndexChanged
        ' reattaches it to tabUser for the permitted department.
        tabAudit.Parent = Nothing

        Return True
    End Function

    Private Sub tabcRootDirectory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabcRootDirectory.SelectedIndexChanged

        LoadTabcRootDirectory()
    End Sub
    ''' <summary>
    ''' Configures the first UCtlTreeFamilyList found on the selected root tab. Its root node is the
    ''' category whose name equals the tab caption and which has no parent, so a caption that
    ''' matches no top-level category leaves RootDirectoryData as Nothing.
    ''' </summary>
    Private Sub LoadTabcRootDirectory()
        If directoryList Is Nothing Then
            Return
        End If

        Dim tab = tabcRootDirectory.SelectedTab.Text

        With tabcRootDirectory.SelectedTab
            If .Controls.Count > 0 Then
                For index = 0 To .Controls.Count - 1
                    Dim uc = TryCast(.Controls.Item(index), UCtlTreeFamilyList)
                    If uc IsNot Nothing Then
                        uc.FindName = txtFindName.Text
                        uc.OnlineFamilyAPI = onlineFamilyAPI
                        uc.RootDirectoryData = directoryList.FirstOrDefault(Function(x) x.Name = tab AndAlso x.ParentID Is Nothing)
                        uc.TreeDirectoryData = directoryList
                        ' This runs on every tab switch, so removing before adding keeps exactly
                        ' one subscription per event instead of attaching the handler again each
                        ' time.
                        RemoveHandler uc.CreateFamilyEvent, AddressOf CreateFamilyEvent
                        AddHandler uc.CreateFamilyEvent, AddressOf CreateFamilyEvent
                        RemoveHandler uc.DownFamilyEvent, AddressOf DownFamilyEvent
                        AddHandler uc.DownFamilyEvent, AddressOf DownFamilyEvent
                        RemoveHandler uc.ShowDetailPanel, AddressOf ShowDetailEvent
                        AddHandler uc.ShowDetailPanel, AddressOf ShowDetailEvent
                        uc.IsAdmin(True)
                        Exit For 'Found it. No need to continue.                        
                    End If
                Next
            End If

        End With

    End Sub
    ''' <summary>
    ''' Expands the form to its maximum size to reveal the detail panel and shows the clicked item's
    ''' preview, its name and a root-dash-category label. The property grid is filled with a fixed
    ''' list of name, value and group rows that does not come from the item.
    ''' </summary>
    Private Sub ShowDetailEvent(data As FamilyLibraryFileInfo, map As Bitmap, catagoryName As String)
        Dim rootdir = tabcRootDirectory.SelectedTab.Text
        Me.Size = Me.MaximumSize
        Me.PictureBox1.Image = map
        Me.Label4.Text = data.Name
        Me.Label6.Text = rootdir & "-" & catagoryName

        Dim pp As List(Of PropertyData) = New List(Of PropertyData)()

        pp.Add(New PropertyData("高度", "20", "尺寸标注"))
        pp.Add(New PropertyData("宽度", "20", "尺寸标注"))
        pp.Add(New PropertyData("材质", "C30", "材质和装饰"))
        pp.Add(New PropertyData("混凝土类型", "", "材质和装饰"))
        pp.Add(New PropertyData("名称", "参照标高", "标识数据"))
        pp.Add(New PropertyData("型号", "", "标识数据"))

        ' The grid edits a PropertyFile whose DataHub holds the rows; both are kept in fields, so
        ' each click replaces the previous set.
        _myhub = New PropertyHub(pp)

        _myfile = New PropertyFile()
        _myfile.DataHub = _myhub
        Me.PropertyGrid1.SelectedObject = _myfile

    End Sub
    ''' <summary>
    ''' Resolves the item's annex ID to a download GUID and saves the file to fileNamePath. An empty
    ''' GUID ends silently, while a failed download tells the item control to ShowLoad(True) and
    ''' reports the error.
    ''' </summary>
    Private Sub DownFamilyEvent(Id As String, fileNamePath As String, userctl As UCtlFamilyInfoItem)
        Dim Guid As String = onlineFamilyAPI.GetFamilyLibraryFileByAnnexFileId(onlineFamilyAPI.CurreOrgID, Id)
        If Not String.IsNullOrEmpty(Guid) Then
            Dim path = onlineFamilyAPI.DownloadFile(Guid, fileNamePath)
            If Not path Then
                userctl.ShowLoad(True)
                MsgBox("载入族文件失败", MsgBoxStyle.OkOnly, "提示")
            End If
        End If
    End Sub

    '创建
    Private Sub CreateFamilyEvent(Id As String, fileNamePath As String, userctl As UCtlFamilyInfoItem)

    End Sub

    ''' <summary>
    ''' Only the personal center tab does work here: it reloads the user's uploads and then detaches
    ''' or reattaches the audit page by department. The ElseIf avoids reparenting a page that is
    ''' already attached.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Dim tab = TabControl1.SelectedTab.Name
        Select Case tab
            Case "tabPersonalCenter"
                TabMyUpload()
                If departmentName <> "研发" Then '非研发，无审核权限
                    tabAudit.Parent = Nothing
                ElseIf tabAudit.Parent Is Nothing Then
                    tabAudit.Parent = tabUser
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fetches one page of the current user's files sorted by AuditStatus, then re-appends cached
    ''' local files according to the filters. If audit parses as AuditStatusEnum it becomes the
    ''' server filter; otherwise no status filter is sent. Cached files are added when no status is
    ''' chosen (all of them, or only those in catId when a category is set) or when the status is
    ''' 未提交. Any other status shows server data only.
    ''' </summary>
    Private Sub TabMyUpload(Optional audit As String = "", Optional ByVal catId As String = "")
        ' This local hides the field of the same name; only the value parsed here reaches the
        ' server.
        Dim _auditStatus As Nullable(Of Integer) = Nothing
        If Not String.IsNullOrEmpty(audit) Then
            Dim status As AuditStatusEnum = AuditStatusEnum.未提交
            If [Enum].TryParse(Of AuditStatusEnum)(audit, status) Then
                _auditStatus = status
            End If
        End If
        ' Page index and size come from the list control, which is why MyPageEvent sets PageIndex
        ' before calling this.
        Dim userUpLoad As FamilyLibraryFileListData = onlineFamilyAPI.GetCreateUserFamilyLibraryFile(onlineFamilyAPI.CurreOrgID, _userName, _auditStatus, catId, Me.uctlFamilyInfoList_My.PageIndex, Me.uctlFamilyInfoList_My.PageSize, "AuditStatus")
        If Not userUpLoad Is Nothing Then
            uctlFamilyInfoList_My.DataSource = ToFamilyListItemModel(userUpLoad.List)
            uctlFamilyInfoList_My.DataCount = userUpLoad.Count
        End If
        '有数据加载未提交数据
        If audit = "" AndAlso String.IsNullOrEmpty(catId) Then
            If Not listUncommitted Is Nothing AndAlso listUncommitted.Count > 0 Then

                AppendFamilyInfoItem(listUncommitted)
            End If
        ElseIf audit = "" AndAlso Not String.IsNullOrEmpty(catId) Then
            If Not listUncommitted Is Nothing AndAlso listUncommitted.Count > 0 Then
                If String.IsNullOrEmpty(catId) Then
                    AppendFamilyInfoItem(listUncommitted)
                Else
                    ' CategoryID is compared in its string form, the same form
                    ' btnEditCategoryName_ButtonClick stores in m_cmbCategoryValue.
                    AppendFamilyInfoItem(listUncommitted.Where(Function(x) (x.CategoryID.HasValue AndAlso x.CategoryID.Value.ToString = catId)).ToList())
                End If


            End If
        ElseIf audit = "未提交" Then

            If Not listUncommitted Is Nothing AndAlso listUncommitted.Count > 0 Then
                If String.IsNullOrEmpty(catId) Then
                    AppendFamilyInfoItem(listUncommitted)
                Else
                    AppendFamilyInfoItem(listUncommitted.Where(Function(x) (x.CategoryID.HasValue AndAlso x.CategoryID.Value.ToString = catId)).ToList())
                End If

            End If
        End If

    End Sub


    ''' <summary>
    ''' Loads one page of all organisation files for the audit list, sorted by AuditStatus, using
    ''' the list control's page index and size. A Nothing result leaves the current list untouched.
    ''' </summary>
    Private Sub TabPageAudit()
        Dim audit As FamilyLibraryFileListData = onlineFamilyAPI.GetAllFamilyLibraryFile(onlineFamilyAPI.CurreOrgID, "", Me.uctlFamilyInfoList_Audit.PageIndex, Me.uctlFamilyInfoList_Audit.PageSize, "AuditStatus")
        If Not audit Is Nothing Then
            uctlFamilyInfoList_Audit.DataSource = ToFamilyListItemModel(audit.List)
            uctlFamilyInfoList_Audit.DataCount = audit.Count
        End If
    End Sub
    ''' <summary>
    ''' 增加新的族
    ''' </summary>
    ''' <param name="list"></param>
    Friend Sub AppendFamilyInfoItem(list As List(Of FamilyListItemModel))
        ' Returning early on an empty list also skips the count change and Refresh.
        If list.Count = 0 Then
            Return
        End If
        ' Merges into whatever the list currently shows, so a caller that wants a clean list must
        ' first set DataSource from the server, as TabMyUpload does.
        Dim oldList = uctlFamilyInfoList_My.DataSource
        If oldList Is Nothing Then
            oldList = list
        Else
            oldList.AddRange(list)
        End If

        ' Uses the same ordering as ToFamilyListItemModel, ascending audit status and newest first
        ' within a status, so appended items slot into place rather than trailing the server data.
        uctlFamilyInfoList_My.DataSource = oldList.OrderBy(Function(x) x.AuditStatus).ThenByDescending(Function(x) x.CreatedTime).ToList()
        ' This adds the size of the appended list. For example, a server count of 10 with 2
        ' appended items gives 12.
        Dim dataCount = uctlFamilyInfoList_My.DataCount + list.Count
        uctlFamilyInfoList_My.DataCount = dataCount
        uctlFamilyInfoList_My.Refresh()

    End Sub

    ''' <summary>
    ''' Converts server records into list models and downloads each picture attachment into the
    ''' local root folder along the way, so the time taken grows with the number of items. MajorType
    ''' is the dash-joined category path from DirPath. AnnexFilePath is left empty because the
    ''' family files themselves are not downloaded here.
    ''' </summary>
    Private Function ToFamilyListItemModel(familyList As List(Of FamilyLibraryFileInfo)) As List(Of FamilyListItemModel)
        Dim list As New List(Of FamilyListItemModel)

        For Each item In familyList
            Dim familyInfoItem = New FamilyListItemModel With {
                .ID = item.ID.ToString(),
                .AuditStatus = item.AuditStatus,
                .PictureAnnexFilePath = DownFile(item.PictureAnnexFile),
                .Name = item.Name,
                .DimensionMarking = item.DimensionMarking,
                .Material = item.Material,
                .RevitVersion = item.RevitVersion,
                .Other = item.Other,
                .IdentifyingData = item.IdentifyingData,
                .UploadUser = item.CreatedUserName,
                .MajorType = DirPath(item.CategoryID),
                .AnnexFilePath = "",
                .CategoryID = item.CategoryID,
                .CreatedTime = item.CreatedTime
            }
            ' A Photo is built only when the download produced a file. The bytes are read into
            ' memory and copied into a new Bitmap because an Image from FromStream needs its
            ' stream kept open; the copy outlives both Using blocks.
            If IO.File.Exists(familyInfoItem.PictureAnnexFilePath) Then
                Using ms As New MemoryStream(PeltaTia.FileHelpClass.FileReadByte(familyInfoItem.PictureAnnexFilePath))
                    Using img = System.Drawing.Image.FromStream(ms)
                        familyInfoItem.Photo = New Bitmap(img)
                    End Using
                End Using
            End If
            list.Add(familyInfoItem)
        Next
        Dim familyItem = list.OrderBy(Function(x) x.AuditStatus).ThenByDescending(Function(x) x.CreatedTime).ToList()
        Return familyItem
    End Function

    ''' <summary>
    ''' Builds the category path from the top level down, joined with dashes. For node C whose
    ''' parent is B, whose parent is A, the path starts as "C", GetDirectPath(B) makes "B-C" and
    ''' GetDirectPath(A) makes "A-B-C". Returns an empty string when the ID is Nothing, is not in
    ''' directoryList, or the list is empty. A parent missing from the list ends the path at the
    ''' last node found.
    ''' </summary>
    Private Function DirPath(ID As Guid?) As String
        Dim path = String.Empty
        If Not Me.directoryList Is Nothing AndAlso Me.directoryList.Count > 0 Then

            Dim nodes = Me.directoryList.FirstOrDefault(Function(x) x.ID = ID)
            If nodes IsNot Nothing Then
                path = nodes.Name
                If nodes.ParentID.HasValue Then
                    Dim pnode = Me.directoryList.FirstOrDefault(Function(x) x.ID = nodes.ParentID)
                    If pnode IsNot Nothing Then
                        path = Me.GetDirectPath(pnode, path)
                    End If
                End If
            End If

        End If

        Return path
    End Function

    ''' <summary>
    ''' 获取目录层级
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="path"></param>
    ''' <returns></returns>
    Private Function GetDirectPath(ByVal node As FENLALIO.Model.FiveDAPIModel.CategoryDirectoryInfo, ByVal path As String) As String
        ' Prepends this node's name and then recurses to its parent, so the root ends up first.
        path = $"{node.Name}-{path}"
        If node.ParentID.HasValue Then
            Dim pnode = Me.directoryList.FirstOrDefault(Function(x) x.ID = node.ParentID)
            If Not pnode Is Nothing Then
                path = Me.GetDirectPath(pnode, path)
            End If

        End If
        Return path
    End Function

    ''' <summary>
    ''' Ensures the local root folder exists and downloads the attachment there under its own file
    ''' name. It returns that path whether or not the download succeeded, which is why callers check
    ''' File.Exists. A Nothing attachment gives an empty string.
    ''' </summary>
    Private Function DownFile(down As File_Info) As String
        If Not down Is Nothing Then
            PeltaTia.FileHelpClass.CreateDirectory(PubModule.MyDirectoryRoot)
            Dim filePath = $"{PubModule.MyDirectoryRoot}\{Path.GetFileName(down.Name)}"
            onlineFamilyAPI.DownloadFile(down.ID.ToString(), filePath)
            Return filePath

        End If
        Return ""
    End Function

    ''' <summary>
    ''' Recategorises the checked personal items that are 未提交 or 审核不通过. The change is local only and
    ''' reaches the server when btnSubmit_Click sends CategoryID; cancelling or choosing nothing
    ''' changes nothing.
    ''' </summary>
    Private Sub btnUpdateClass_Click(sender As Object, e As EventArgs) Handles btnUpdateClass.Click
        '修改分类
        Dim _updateDir As New UpdateDirFrm()
        _updateDir.StartPosition = FormStartPosition.CenterParent
        If Me.directoryList Is Nothing Then
            Return
        End If
        _updateDir.DirectoryList = Me.directoryList
        If _updateDir.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso _updateDir.TreeSelectDire IsNot Nothing Then
            Dim list = uctlFamilyInfoList_My.DataSource
            For Each item In list.Where(Function(x) x.IsCheck AndAlso (x.AuditStatus = AuditStatusEnum.未提交 OrElse x.AuditStatus = AuditStatusEnum.审核不通过))
                item.CategoryID = _updateDir.TreeSelectDire.ID
                item.MajorType = DirPath(item.CategoryID)
            Next
            uctlFamilyInfoList_My.RefreshData()
            Me.Activate()
        End If

    End Sub

    ''' <summary>
    ''' Needs an organisation ID. The picked .rfa files become local list items that are not on the
    ''' server yet. Storage reads each file's Revit version and preview, and the preview is saved as
    ''' name.png in the local root folder so that submit can send it as PictureAnnexFilePath.
    ''' </summary>
    Private Sub btnUplaod_Click(sender As Object, e As EventArgs) Handles btnUplaod.Click
        '上传族文件
        If String.IsNullOrEmpty(onlineFamilyAPI.CurreOrgID) Then
            Return
        End If

        Dim OpenFileDialog1 = New OpenFileDialog()
        OpenFileDialog1.Filter = "族文件|*.rfa;"
        OpenFileDialog1.Title = "上传族"
        OpenFileDialog1.Multiselect = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim uploadList As New List(Of FamilyListItemModel)
            If OpenFileDialog1.FileNames.Count > 0 Then
                PeltaTia.FileHelpClass.CreateDirectory(PubModule.MyDirectoryRoot)
                For Each item In OpenFileDialog1.FileNames
                    Dim upload As New FamilyListItemModel
                    upload.Name = PeltaTia.FileHelpClass.GetFileName(item, False)
                    ' Keeps the original local path, which btnSubmit_Click sends as the file to
                    ' add.
                    upload.AnnexFilePath = item
                    upload.CreatedTime = DateTime.Now
                    upload.UploadUser = _userName
                    Dim filePath As String = $"{PubModule.MyDirectoryRoot}\{upload.Name}.png"
                    Dim st As New Storage(item)
                    ' Finally disposes the Storage even when reading the version or the thumbnail
                    ' throws; such an exception still propagates, and later files are not
                    ' processed.
                    Try
                        upload.RevitVersion = st.PartAtomInfo.RevitVersion
                        Dim image As System.Drawing.Image = st.ThumbnailImage.GetPreviewAsImage()
                        upload.Photo = image
                        If Not upload.Photo Is Nothing Then
                            upload.PictureAnnexFilePath = filePath
                            Using bit As Bitmap = New Bitmap(image)
                                Dim gh As Graphics = Graphics.FromImage(bit)
                                bit.Save(upload.PictureAnnexFilePath)
                                gh.Dispose()
                            End Using
                        End If
                    Finally
                        st.Dispose()
                    End Try
                    uploadList.Add(upload)
                Next
                ' Kept in the cache as well as in the visible list so that a later server reload
                ' does not drop them.
                listUncommitted.AddRange(uploadList)
                AppendFamilyInfoItem(uploadList)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Deletes only checked 未提交 items, and only locally, since those were never uploaded. The cache
    ''' is then rebuilt from the 未提交 items still in the list. TabMyUpload reloads the server page
    ''' and appends that cache, without the current status and category filters.
    ''' </summary>
    Private Sub btnUserDelete_Click(sender As Object, e As EventArgs) Handles btnUserDelete.Click
        Dim list = uctlFamilyInfoList_My.DataSource
        If list Is Nothing Then
            Return
        End If
        If Not list.Any(Function(x) x.IsCheck AndAlso x.AuditStatus = AuditStatusEnum.未提交) Then
            MsgBox("删除请选择审核状态为‘未提交’", MsgBoxStyle.OkOnly, "提示")
            Return
        End If

        Dim dellist = list.Where(Function(x) x.IsCheck AndAlso x.AuditStatus = AuditStatusEnum.未提交).ToList()

        For index = 0 To dellist.Count - 1
            Dim item = dellist(index)
            list.Remove(item)
        Next
        Me.listUncommitted = list.Where(Function(x) x.AuditStatus = AuditStatusEnum.未提交).ToList()
        TabMyUpload()


    End Sub


#Region "审核相关"
    Private Sub btnPass_Click(sender As Object, e As EventArgs) Handles btnPass.Click
        PassFun(AuditStatusEnum.审核通过)
    End Sub
    Private Sub btnNoPass_Click(sender As Object, e As EventArgs) Handles btnNoPass.Click
        PassFun(AuditStatusEnum.审核不通过)
    End Sub
    ''' <summary>
    ''' 审核动作
    ''' </summary>
    ''' <param name="auditEnum"></param>
    Private Sub PassFun(ByVal auditEnum As AuditStatusEnum)
        Dim listItem = uctlFamilyInfoList_Audit.DataSource
        Dim list = listItem.Where(Function(x) x.IsCheck AndAlso x.AuditStatus = AuditStatusEnum.待审核).ToList()
        If list.Count > 0 Then
            Dim ids = String.Empty
            For Each item In list.Select(Function(x) x.ID)
                ids = $"{ids}'{item}',"
            Next
            If Not String.IsNullOrWhiteSpace(ids) Then
                ids = ids.Substring(0, ids.Length - 1)
            End If

            If onlineFamilyAPI.BatchUpdateAuditStatusFamilyLibraryFile(onlineFamilyAPI.CurreOrgID, auditEnum, $"[{ids}]") Then
                TabPageAudit()

            End If


        End If

    End Sub

    ''' <summary>
    ''' After confirmation, refuses the whole deletion when any checked item is still 待审核, so
    ''' pending files must be approved or rejected first.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If MsgBox("是否确定删除？删除后将无法恢复。", MsgBoxStyle.OkCancel, "提示") = vbCancel Then
            Return
        End If
        Dim listItem = uctlFamilyInfoList_Audit.DataSource
        If listItem.Any(Function(x) x.IsCheck AndAlso x.AuditStatus = AuditStatusEnum.待审核) Then
            MsgBox("选择中有‘待审核’,请先进行审批", MsgBoxStyle.OkOnly, "提示")
            Return
        End If

        Dim list = listItem.Where(Function(x) x.IsCheck).ToList()

        DeleteFamilyInfo(list)
    End Sub
    ''' <summary>
    ''' 删除族
    ''' </summary>
    ''' <param name="list"></param>
    Private Sub DeleteFamilyInfo(ByVal list As List(Of FamilyListItemModel))
        Dim faild = String.Empty
        For Each item In list
            If Not onlineFamilyAPI.DeleFamilyLibraryFile(onlineFamilyAPI.CurreOrgID, item.ID) Then
                faild = $"{faild}{item.Name}、"
            End If

        Next
        If Not String.IsNullOrWhiteSpace(faild) Then
            MsgBox($"删除失败 {faild}", MsgBoxStyle.OkOnly, "提示")
        End If
        TabPageAudit()
    End Sub
#End Region
    ''' <summary>
    ''' The paging handlers store the requested page in the list control first, because the loaders
    ''' read PageIndex from it.
    ''' </summary>
    Private Sub AuditPageEvent(pageIndex As Integer)
        uctlFamilyInfoList_Audit.PageIndex = pageIndex
        TabPageAudit()
    End Sub

    Private Sub MyPageEvent(pageIndex As Integer)
        uctlFamilyInfoList_My.PageIndex = pageIndex
        TabMyUpload()
    End Sub

    ''' <summary>
    ''' Before the audit page loads, the 未提交 items of the personal list are copied into the cache so
    ''' that the next TabMyUpload can re-add them. Any other page reloads the personal list without
    ''' filters.
    ''' </summary>
    Private Sub tabUser_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabUser.SelectedIndexChanged
        Dim name As String = Me.tabUser.SelectedTab.Name
        If name = "tabAudit" Then
            Dim audit = uctlFamilyInfoList_My.DataSource
            If Not audit Is Nothing Then '加载未提交的数据缓存
                listUncommitted = audit.Where(Function(x) x.AuditStatus = AuditStatusEnum.未提交).ToList()
            End If

            TabPageAudit()

        Else
            TabMyUpload()

        End If
    End Sub

    ''' <summary>
    ''' Checked items may be 未提交, 待审核 or 审核不通过; any other checked status, or a checked 未提交 item
    ''' without a category, cancels the whole submit. New items are added to the server with their
    ''' local file and preview. Existing ones are set to 待审核 together with their possibly changed
    ''' category. Each success sets the item to 待审核 locally, and the names of failures are gathered
    ''' into one message.
    ''' </summary>
    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        '提交
        Dim list = uctlFamilyInfoList_My.DataSource
        If list Is Nothing OrElse list.Count = 0 Then
            Return
        End If
        Dim checkList = list.Where(Function(x) x.IsCheck).ToList()
        If checkList.Any(Function(x) x.AuditStatus <> AuditStatusEnum.未提交 AndAlso x.AuditStatus <> AuditStatusEnum.审核不通过 AndAlso x.AuditStatus <> AuditStatusEnum.待审核) Then
            MsgBox("请选择审核状态为‘未提交’、‘待审核’和‘审核不通过’", MsgBoxStyle.OkOnly, "提示")
            Return
        End If
        If checkList.Any(Function(x) x.AuditStatus = AuditStatusEnum.未提交 AndAlso Not x.CategoryID.HasValue) Then
            MsgBox("请先设置专业类型", MsgBoxStyle.OkOnly, "提示")
            Return
        End If

        Dim failed As String = String.Empty

        For Each item In list.Where(Function(x) x.IsCheck AndAlso (x.AuditStatus = AuditStatusEnum.未提交 OrElse x.AuditStatus = AuditStatusEnum.审核不通过 OrElse x.AuditStatus = AuditStatusEnum.待审核))
            Dim family As New FamilyLibraryFileInfoPostModel
            If item.CategoryID.HasValue Then
                family.CategoryID = item.CategoryID.Value
            End If
            family.AnnexFilePath = item.AnnexFilePath
            family.DimensionMarking = item.DimensionMarking
            family.IdentifyingData = item.IdentifyingData
            family.Material = item.Material
            family.RevitVersion = item.RevitVersion
            family.Name = item.Name
            family.PictureAnnexFilePath = item.PictureAnnexFilePath
            family.Other = item.Other
            ' A 未提交 item has no server ID yet, so it is added rather than updated; a Nothing
            ' result counts as a failure.
            If item.AuditStatus = AuditStatusEnum.未提交 Then '新的族
                Dim result = onlineFamilyAPI.AddFamilyLibraryFileAndAuditStatus(onlineFamilyAPI.CurreOrgID, family)
                If result Is Nothing Then
                    failed = $"{failed}{item.Name}、"
                Else
                    item.AuditStatus = AuditStatusEnum.待审核
                End If
            Else
                ' item.CategoryID.ToString() yields an empty string when the item has no category.
                If Not onlineFamilyAPI.UpdateFamilyLibraryFile_AuditStatusCategory(onlineFamilyAPI.CurreOrgID, item.ID, AuditStatusEnum.待审核, item.CategoryID.ToString()) Then
                    failed = $"{failed}{item.Name}、"
                Else
                    item.AuditStatus = AuditStatusEnum.待审核
                End If
            End If

        Next

        ' Items submitted just now leave the cache whatever happened to the others; the list is
        ' reloaded only when every item succeeded.
        Me.listUncommitted.RemoveAll(Function(x) x.AuditStatus <> AuditStatusEnum.未提交)
        If Not String.IsNullOrEmpty(failed) Then
            MsgBox($"{failed} 提交失败 ", MsgBoxStyle.OkOnly, "提示")
        Else
            TabMyUpload()
        End If

    End Sub

    ''' <summary>
    ''' SelectedIndex -1 means no status is chosen, so the list is left as it is.
    ''' </summary>
    Private Sub cmbFiltrateState_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFiltrateState.SelectedIndexChanged
        If cmbFiltrateState.SelectedIndex > -1 Then
            TabMyUpload(cmbFiltrateState.Text, m_cmbCategoryValue)
        End If
    End Sub


    ''' <summary>
    ''' Button 0 clears the category filter and button 1 picks one from a category tree. The dialog
    ''' receives a freshly fetched category list, but the caption is still built by DirPath from the
    ''' list cached in InitData. Closing with OK but no selection clears the filter as well.
    ''' </summary>
    Private Sub btnEditCategoryName_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles btnEditCategoryName.ButtonClick
        If e.Button.Index = 0 Then '清除
            Me.btnEditCategoryName.Text = ""
            m_cmbCategoryValue = String.Empty
            TabMyUpload(cmbFiltrateState.Text, m_cmbCategoryValue)
        ElseIf e.Button.Index = 1 Then '打开编辑框修改
            Dim _updateDir As New UpdateDirFrm()
            _updateDir.StartPosition = FormStartPosition.CenterParent
            _updateDir.DirectoryList = Me.onlineFamilyAPI.GetCategoryDirectory(onlineFamilyAPI.CurreOrgID, "", 1, 120, "Sort")
            If _updateDir.ShowDialog() = DialogResult.OK Then
                If Not _updateDir.TreeSelectDire Is Nothing Then
                    Me.btnEditCategoryName.Text = DirPath(_updateDir.TreeSelectDire.ID)
                    m_cmbCategoryValue = _updateDir.TreeSelectDire.ID.ToString()

                Else
                    Me.btnEditCategoryName.Text = ""
                    m_cmbCategoryValue = String.Empty

                End If
                TabMyUpload(cmbFiltrateState.Text, m_cmbCategoryValue)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Clearing the text by hand removes the category filter too. A non-empty value does nothing
    ''' here because the ID is set only through the dialog.
    ''' </summary>
    Private Sub btnEditCategoryName_EditValueChanged(sender As Object, e As EventArgs) Handles btnEditCategoryName.EditValueChanged
        If String.IsNullOrEmpty(btnEditCategoryName.EditValue) Then
            m_cmbCategoryValue = String.Empty
            TabMyUpload(cmbFiltrateState.Text, m_cmbCategoryValue)
        End If

    End Sub

    ''' <summary>
    ''' Unlike LoadTabcRootDirectory, this updates every tree control on the selected root tab,
    ''' giving each the search text and reloading it with LoadFamilyInfo(False).
    ''' </summary>
    Private Sub btnFindName_Click(sender As Object, e As EventArgs) Handles btnFindName.Click

        '防止自动触发
        If directoryList Is Nothing Then
            Return
        End If

        '打开页面 加载选中
        Dim rootdir = tabcRootDirectory.SelectedTab.Text

        With tabcRootDirectory.SelectedTab
            If .Controls.Count > 0 Then
                For index = 0 To .Controls.Count - 1
                    Dim uc = TryCast(.Controls.Item(index), UCtlTreeFamilyList)
                    If uc IsNot Nothing Then
                        uc.FindName = txtFindName.Text
                        uc.LoadFamilyInfo(False)
                    End If
                Next
            End If

        End With


    End Sub

    ''' <summary>
    ''' Works like btnFindName_Click after clearing the search box, so the trees reload without a
    ''' name filter. The text is cleared even when directoryList is Nothing.
    ''' </summary>
    Private Sub btnResetFind_Click(sender As Object, e As EventArgs) Handles btnResetFind.Click
        txtFindName.Text = String.Empty
        '防止自动触发
        If directoryList Is Nothing Then
            Return
        End If

        '打开页面 加载选中
        Dim rootdir = tabcRootDirectory.SelectedTab.Text

        With tabcRootDirectory.SelectedTab
            If .Controls.Count > 0 Then
                For index = 0 To .Controls.Count - 1
                    Dim uc = TryCast(.Controls.Item(index), UCtlTreeFamilyList)
                    If uc IsNot Nothing Then
                        uc.FindName = txtFindName.Text
                        uc.LoadFamilyInfo(False)
                    End If
                Next
            End If

        End With
    End Sub

    ''' <summary>
    ''' Shrinks the form back to its minimum size, hiding the detail panel that ShowDetailEvent
    ''' opens by maximising the form.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Me.Size = Me.MinimumSize
    End Sub
End Class
