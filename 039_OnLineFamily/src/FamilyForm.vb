' Browses a server-side family library inside a Revit window. The directory list from the UcSysAPI
' object is grouped by parent id and shown as one lazily expanded tree per tab. Clicking a leaf
' directory splits its files into preview images, .rfa files and .json property files, keyed by
' base name, and pages the previews ten at a time into cards, caching them under the Download
' folder beside the assembly. Card events either download the .rfa and pass the family name to an
' ExternalEvent handler so the Revit work runs in Revit's API context, or download the .json and
' show its properties in the details panel. Init must run before a card's load or create button is
' used, and a leaf node must be clicked before searching or paging, because both read the state
' that click leaves.
Imports FENLALIO
Imports FENLALIO.Model
Imports LockClass
Imports Newtonsoft.Json

Public Class FamilyForm
    ''' <summary>
    ''' Set by the form's Load handler through GetSysAPIObj; when it stays Nothing the Load handler
    ''' returns early and no tab content is built.
    ''' </summary>
    Private SysAPIObj As UcSysAPI
    ''' <summary>
    ''' Directory tree grouped by parent id: each key is a parent id and each value a Collection of
    ''' the FileDirectory entries under it, in the order the service returned them.
    ''' </summary>
    Private DireCol As Collection
    ''' <summary>
    ''' Root for preview caches and downloaded .json files, set in Load to the Family\Download
    ''' folder beside the executing assembly; while it is empty IsUnderDownloadPath returns False,
    ''' so nothing is cached.
    ''' </summary>
    Private DownLoadPath As String = ""
    ''' <summary>
    ''' Files of the current listing split by extension and keyed by file name without extension, so
    ''' the .JPG, .rfa and .json of one family share a key; replaced by each LoadFile or
    ''' LoadselectFile and read by paging, DownFile and FamilyDetailsEvetn.
    ''' </summary>
    Dim curBmpCol As Collection
    Dim curFileCol As Collection
    Dim curJsonFileCol As Collection

    ''' <summary>
    ''' Preview folder and directory id of the last clicked leaf node; both stay Nothing until then,
    ''' which Button5_Click checks.
    ''' </summary>
    Dim curDirePath As String
    Dim curParentId As String

    ''' <summary>
    ''' Created in Init; funName and familyName are set on the handler just before each Raise, so
    ''' the handler reads the values of the latest request.
    ''' </summary>
    Dim m_Handler As LoadFamilyEx
    Dim m_ExEvent As Autodesk.Revit.UI.ExternalEvent
    Dim isF As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub Init()
        m_Handler = New LoadFamilyEx
        m_ExEvent = Autodesk.Revit.UI.ExternalEvent.Create(m_Handler)
    End Sub
    ''' <summary>
    ''' Assigns through ByRef, so the Load call fills the form's field directly; returns False when
    ''' the lock class supplies no UcSysAPI.
    ''' </summary>
    Private Function GetSysAPIObj(ByRef SysAPIObj As UcSysAPI) As Boolean
        SysAPIObj = CType(WELSAVIOLockClass.SysAPIObj(), UcSysAPI)
        If SysAPIObj Is Nothing Then
            Return False
        End If
        Return True
    End Function
    Private Sub ShowFamilyDlg_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Width of the left pane plus border only, which hides the details panel until a card asks
        ' for details.
        Me.Size = New Size(splCenter.Panel1.Size.Width + 16, Me.Size.Height)
        Me.TabControlType.TabPages.RemoveAt(Me.TabControlType.TabPages.Count - 1)

        If Not GetSysAPIObj(SysAPIObj) Then
            Return
        End If
        DownLoadPath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) + "\Family\Download"
        LoadDirectoryList(DireCol)
        ' Setting SelectedIndex to the value it already has raises no SelectedIndexChanged, so the
        ' handler is called directly to build the first tab.
        Me.TabControlType.SelectedIndex = 0
        TabControlType_SelectedIndexChanged(Nothing, Nothing)


    End Sub
    Private Sub LoadDirectoryList(ByRef DireCol As Collection)

        ' A Nothing list leaves DireCol empty, so the trees show no nodes.
        DireCol = New Collection
        Dim DireList = SysAPIObj.GetUserDirectoryList
        If DireList Is Nothing Then Return
        For i As Integer = 0 To DireList.Count - 1
            Dim OneDir = DireList(i)
            Dim ColTemp As Collection = Nothing
            ' Groups each entry under its parent id, and a parent seen for the first time gets a
            ' new Collection; e.g. entries with parents P, Q, P give two groups, with P holding
            ' two entries in listing order.
            If DireCol.Contains(OneDir.FileDirectoryParentID) Then
                ColTemp = DireCol.Item(OneDir.FileDirectoryParentID)
            Else
                ColTemp = New Collection
                DireCol.Add(ColTemp, OneDir.FileDirectoryParentID)
            End If
            ColTemp.Add(OneDir)
        Next

    End Sub
    Private Sub LoadDirc(ByVal dirCollection As Collection, ByVal tabtype As String, ByRef TreeViewFamilyType As TreeView)

        TreeViewFamilyType.Nodes.Clear()
        ' The tab-level entries are read from the group under this fixed key; only the entry whose
        ' name equals the tab text is used, and its children become the tree's root nodes.
        Dim FileDirectoryClassID As String = "00000"
        If dirCollection.Contains(FileDirectoryClassID) Then
            Dim Col As Collection = CType(dirCollection(FileDirectoryClassID), Collection)
            Dim colCnt As Integer = Col.Count
            For K As Integer = 1 To colCnt
                Dim oneDir As FileDirectory = CType(Col(K), FileDirectory)
                If oneDir.FileDirectoryClassName = tabtype Then

                    If dirCollection.Contains(oneDir.FileDirectoryClassID) Then

                        Dim Collayer As Collection = CType(dirCollection(oneDir.FileDirectoryClassID), Collection)
                        Dim colCntlayer As Integer = Collayer.Count

                        For y As Integer = 1 To colCntlayer
                            Dim onelayeDir As FileDirectory = CType(Collayer(y), FileDirectory)
                            Dim node As TreeNode = TreeViewFamilyType.Nodes.Add(onelayeDir.FileDirectoryClassName)
                            node.Tag = onelayeDir.FileDirectoryClassID
                            If dirCollection.Contains(CStr(node.Tag)) Then
                                ' An empty placeholder child makes the node expandable without
                                ' loading its children; TreeViewFamilyType_AfterExpand replaces it
                                ' through LoadDircNode.
                                Dim tempNode As TreeNode = node.Nodes.Add("")

                            End If
                        Next
                    End If

                End If

            Next

        End If


    End Sub
    ''' <summary>
    ''' Returns the ids of every leaf directory under the tab entry named tabtype; the keyword
    ''' search lists each of them.
    ''' </summary>
    Private Function GetAlltempId(ByVal dirCollection As Collection, ByVal tabtype As String) As List(Of String)
        Dim alltempId As New List(Of String)
        Dim FileDirectoryClassID As String = "00000"
        If dirCollection.Contains(FileDirectoryClassID) Then
            Dim Col As Collection = CType(dirCollection(FileDirectoryClassID), Collection)
            Dim colCnt As Integer = Col.Count
            For K As Integer = 1 To colCnt
                Dim oneDir As FileDirectory = CType(Col(K), FileDirectory)
                If oneDir.FileDirectoryClassName = tabtype Then
                    If dirCollection.Contains(oneDir.FileDirectoryClassID) Then
                        GettempId(dirCollection, oneDir.FileDirectoryClassID, alltempId)
                    End If

                End If

            Next

        End If
        Return alltempId
    End Function
    ''' <summary>
    ''' Depth-first: an id that is itself a key in dirCollection has children and is descended into,
    ''' otherwise it is a leaf and is added once. The caller must check that FileDirectoryClassID is
    ''' a key, because indexing a Collection with a missing key throws.
    ''' </summary>
    Private Sub GettempId(ByVal dirCollection As Collection, ByVal FileDirectoryClassID As String, ByRef tempIdList As List(Of String))
        Dim Collayer As Collection = CType(dirCollection(FileDirectoryClassID), Collection)
        Dim colCntlayer As Integer = Collayer.Count

        For y As Integer = 1 To colCntlayer
            Dim onelayeDir As FileDirectory = CType(Collayer(y), FileDirectory)
            Dim tempId As String = onelayeDir.FileDirectoryClassID
            If dirCollection.Contains(tempId) Then
                GettempId(dirCollection, tempId, tempIdList)
            Else
                If Not tempIdList.Contains(tempId) Then tempIdList.Add(tempId)
            End If
        Next
    End Sub

    Private Sub LoadDircNode(ByVal dirCollection As Collection, ByRef node As TreeNode)

        ' Clearing first removes the placeholder and any children from an earlier expansion, so
        ' re-expanding reloads from DireCol instead of duplicating nodes.
        node.Nodes.Clear()
        Dim ParentId As String = CStr(node.Tag)
        If dirCollection.Contains(ParentId) Then
            Dim collayer As Collection = CType(dirCollection.Item(ParentId), Collection)
            Dim colCnt As Integer = collayer.Count
            For Y As Integer = 1 To colCnt
                Dim oneDir As FileDirectory = CType(collayer.Item(Y), FileDirectory)
                Dim nodeChild As TreeNode = node.Nodes.Add(oneDir.FileDirectoryClassName)
                nodeChild.Tag = oneDir.FileDirectoryClassID

                If dirCollection.Contains(CStr(nodeChild.Tag)) Then
                    Dim tempNode As TreeNode = nodeChild.Nodes.Add("")

                End If

            Next
        End If


    End Sub

    ''' <summary>
    ''' Accepts only a bare name with no directory part, so combining it with a folder keeps the
    ''' result inside that folder; e.g. a name containing a backslash fails the GetFileName
    ''' comparison.
    ''' </summary>
    Private Function IsPlainFileName(ByVal name As String) As Boolean
        Return Not String.IsNullOrEmpty(name) AndAlso IO.Path.GetFileName(name) = name AndAlso name <> "." AndAlso name <> ".."
    End Function
    Private Function IsUnderDownloadPath(ByVal dire As String) As Boolean
        If String.IsNullOrEmpty(DownLoadPath) OrElse String.IsNullOrEmpty(dire) Then Return False
        ' Both paths end in exactly one backslash, so a sibling such as ...\Download2 does not
        ' count as being under ...\Download.
        Dim basePath As String = IO.Path.GetFullPath(DownLoadPath).TrimEnd("\"c) & "\"
        Dim direPath As String = IO.Path.GetFullPath(dire).TrimEnd("\"c) & "\"
        Return direPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Loads a local file in dire whose name equals fileinfo.FileName. Otherwise it asks the
    ''' service for a temporary download URL, downloads the image and saves it into dire when dire
    ''' is under DownLoadPath and the name is a bare file name. Returns Nothing when the service
    ''' gives no download info.
    ''' </summary>
    Private Function GetBmp(ByVal dire As String, ByVal fileinfo As FileAndDirectoryInfo) As Bitmap
        Dim downfileinfo As FileDetail
        Dim dowbmp As Bitmap
        Dim storeLocal As Boolean = IsUnderDownloadPath(dire)
        If storeLocal AndAlso IO.Directory.Exists(dire) Then
            Dim fileNames = IO.Directory.GetFiles(dire)
            For i As Integer = 0 To fileNames.Length - 1
                Dim tempfilename = fileNames(i)
                ' Only the file name part is compared, and the comparison is case-sensitive.
                tempfilename = tempfilename.Substring(tempfilename.LastIndexOf("\") + 1)
                If tempfilename = fileinfo.FileName Then
                    Return New Bitmap(fileNames(i))
                End If

            Next
        End If
        '若不存在预览层在下载
        If storeLocal AndAlso Not IO.Directory.Exists(dire) Then
            IO.Directory.CreateDirectory(dire)
        End If
        downfileinfo = SysAPIObj.GetDownloadFileInfo(fileinfo.FileID)
        dowbmp = Nothing
        If downfileinfo IsNot Nothing Then
            dowbmp = HttpHelpers.HttpHelperClient.HttpHelperClientInstance.DownloadToBitmap(downfileinfo.NewTempDownUrl())
            If storeLocal AndAlso IsPlainFileName(downfileinfo.FileName) Then
                dowbmp.Save(dire + "\" + downfileinfo.FileName)
            End If
        End If
        Return dowbmp

    End Function
    Private Sub LoadPageUpDown(ByRef pnl As System.Windows.Forms.Panel, ByVal fileCount As Integer)
        pnl.Controls.Clear()

        Dim Btnup As Button = New Button
        pnl.Controls.Add(Btnup)
        Btnup.Text = "上一页"
        Btnup.Location = New Point(20, 5)
        AddHandler Btnup.Click, AddressOf Btnup_Click
        Dim Btndown As Button = New Button
        pnl.Controls.Add(Btndown)
        Btndown.Text = "下一页"
        Btndown.Location = New Point(100, 5)
        AddHandler Btndown.Click, AddressOf Btndown_Click
        Dim Btnjump As Button = New Button
        Btnjump.Text = "跳转"
        pnl.Controls.Add(Btnjump)
        Btnjump.Location = New Point(180, 5)
        AddHandler Btnjump.Click, AddressOf Btnjump_Click
        ' E.g. 23 images give Ceiling(2.3) = 3 pages, and zero images give 0 pages.
        Dim pageCount As Integer = CInt(Math.Ceiling(fileCount / 10))
        Dim tex As TextBox = New TextBox
        ' The page count is stored in the text box's Name, which Btndown_Click and Btnjump_Click
        ' read as the last page. The paging handlers find this box as Controls.Item(3), which
        ' relies on the three buttons being added before it.
        tex.Name = pageCount
        pnl.Controls.Add(tex)
        tex.Location = New Point(280, 6)
        tex.Width = 80
        tex.Text = "1"
        Dim lab As Label = New Label
        lab.Text = "1/" + pageCount.ToString + ",总数" + fileCount.ToString + ",每页10"
        lab.AutoSize = True
        pnl.Controls.Add(lab)
        lab.Location = New Point(385, 12)

    End Sub
    ''' <summary>
    ''' Removes the thumbnail cards and releases them and their previews. The preview shown in the
    ''' details panel is kept.
    ''' </summary>
    Private Sub ClearCards(ByVal pnl As System.Windows.Forms.TableLayoutPanel)
        ' Copying to an array first lets the loop dispose controls after they have left the panel,
        ' instead of iterating a collection that changes.
        Dim olds(pnl.Controls.Count - 1) As Control
        pnl.Controls.CopyTo(olds, 0)
        pnl.Controls.Clear()
        For Each c As Control In olds
            Dim card As UserCtrlFamilyShow = TryCast(c, UserCtrlFamilyShow)
            ' The card whose preview is showing in picbImg shares that Image, so it is not
            ' disposed and the details panel can still draw it.
            If card IsNot Nothing AndAlso card.PictureBox1.Image IsNot Nothing AndAlso card.PictureBox1.Image IsNot picbImg.Image Then
                Dim img As Image = card.PictureBox1.Image
                card.PictureBox1.Image = Nothing
                img.Dispose()
            End If
            c.Dispose()
        Next
    End Sub
    ''' <summary>
    ''' Repages the listing already in curBmpCol without asking the service again; cards built here
    ''' get no CurrTreeNode, so their details show an empty type path.
    ''' </summary>
    Private Sub LoadFileNofresh(ByVal direPath As String, ByVal curPage As Integer, ByRef TableLayoutPnl As System.Windows.Forms.TableLayoutPanel)
        ClearCards(TableLayoutPnl)
        If curBmpCol.Count > 0 Then
            ' Page n covers the 1-based items (n-1)*10+1 to n*10, clipped to the count: with 23
            ' images, page 3 shows items 21 to 23.
            Dim startIdx As Integer = (curPage - 1) * 10 + 1
            Dim endIdx As Integer = curPage * 10
            If endIdx > curBmpCol.Count Then endIdx = curBmpCol.Count
            For K As Integer = startIdx To endIdx
                Dim oneFile As FileAndDirectoryInfo = CType(curBmpCol(K), FileAndDirectoryInfo)
                Dim bmp As Bitmap = GetBmp(direPath, oneFile)
                Dim uc As Control = New UserCtrlFamilyShow

                CType(uc, UserCtrlFamilyShow).Init(True, bmp, oneFile.FileName, oneFile.FileDirectoryParentID)
                ' When an .rfa is already in the Family folder beside the assembly, the card's
                ' load button is replaced by the create button.
                Dim rfaPath As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) + "\Family\" + CType(uc, UserCtrlFamilyShow).familyName.Replace(".JPG", "") + ".rfa"
                Dim fle As IO.FileInfo = New IO.FileInfo(rfaPath)
                If fle.Exists Then
                    CType(uc, UserCtrlFamilyShow).BtnLoad.Visible = False
                    CType(uc, UserCtrlFamilyShow).Btn_Create.Visible = True

                End If

                uc.Dock = Windows.Forms.DockStyle.Fill
                AddHandler CType(uc, UserCtrlFamilyShow).DownLoadEvent, AddressOf DownLoadEvent
                AddHandler CType(uc, UserCtrlFamilyShow).CreateElemEvent, AddressOf CreateElemEvent
                AddHandler CType(uc, UserCtrlFamilyShow).DetailsEvent, AddressOf FamilyDetailsEvetn
                uc.Show()
                TableLayoutPnl.Controls.Add(uc)
            Next
        End If


    End Sub
    Private Sub LoadFile(ByVal currNode As TreeNode, ByVal ParentId As String, ByVal direPath As String, ByVal curPage As Integer, ByRef TableLayoutPnl As System.Windows.Forms.TableLayoutPanel)
        ClearCards(TableLayoutPnl)
        ' Only the first 500 entries of the directory are fetched.
        Dim curFileLst = SysAPIObj.GetFileDirectoryList("", ParentId, 1, 500)
        curBmpCol = New Collection
        curFileCol = New Collection
        curJsonFileCol = New Collection
        For i As Integer = 0 To curFileLst.FileList.Count - 1
            Dim oneFile As FileAndDirectoryInfo = curFileLst.FileList(i)
            ' Extensions are compared case-sensitively, so a .jpg file, for instance, is not
            ' listed. Keys must be unique within each collection, and a repeated base name makes
            ' Add throw.
            If oneFile.FileExtension = ".JPG" Then
                curBmpCol.Add(oneFile, oneFile.FileName.Replace(".JPG", ""))
            ElseIf oneFile.FileExtension = ".rfa" Then
                curFileCol.Add(oneFile, oneFile.FileName.Replace(".rfa", ""))
            ElseIf oneFile.FileExtension = ".json" Then
                curJsonFileCol.Add(oneFile, oneFile.FileName.Replace(".json", ""))
            End If
        Next
        If curBmpCol.Count > 0 Then
            Dim startIdx As Integer = (curPage - 1) * 10 + 1
            Dim endIdx As Integer = curPage * 10
            If endIdx > curBmpCol.Count Then endIdx = curBmpCol.Count
            For K As Integer = startIdx To endIdx
                Dim oneFile As FileAndDirectoryInfo = CType(curBmpCol(K), FileAndDirectoryInfo)
                Dim bmp As Bitmap = GetBmp(direPath, oneFile)
                Dim uc As Control = New UserCtrlFamilyShow
                ' Only cards built here carry the tree node, which FamilyDetailsEvetn shows as the
                ' type path.
                CType(uc, UserCtrlFamilyShow).CurrTreeNode = currNode
                CType(uc, UserCtrlFamilyShow).Init(True, bmp, oneFile.FileName, oneFile.FileDirectoryParentID)
                Dim rfaPath As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) + "\Family\" + CType(uc, UserCtrlFamilyShow).familyName.Replace(".JPG", "") + ".rfa"
                Dim fle As IO.FileInfo = New IO.FileInfo(rfaPath)
                If fle.Exists Then
                    CType(uc, UserCtrlFamilyShow).BtnLoad.Visible = False
                    CType(uc, UserCtrlFamilyShow).Btn_Create.Visible = True

                End If

                uc.Dock = Windows.Forms.DockStyle.Fill
                AddHandler CType(uc, UserCtrlFamilyShow).DownLoadEvent, AddressOf DownLoadEvent
                AddHandler CType(uc, UserCtrlFamilyShow).CreateElemEvent, AddressOf CreateElemEvent
                AddHandler CType(uc, UserCtrlFamilyShow).DetailsEvent, AddressOf FamilyDetailsEvetn
                uc.Show()
                TableLayoutPnl.Controls.Add(uc)
            Next
        End If
    End Sub
    ''' <summary>
    ''' With an empty keyword, lists only ParentId. Otherwise it searches every leaf directory of
    ''' the selected tab for names containing the keyword, keeping the first entry for each base
    ''' name. Button5_Click only passes text that matches its pattern, so calls from there never
    ''' have an empty keyword.
    ''' </summary>
    Private Sub LoadselectFile(ByVal ParentId As String, ByVal direPath As String, ByVal curPage As Integer, ByVal keywoard As String, ByRef TableLayoutPnl As System.Windows.Forms.TableLayoutPanel)
        ClearCards(TableLayoutPnl)
        curBmpCol = New Collection
        curFileCol = New Collection
        curJsonFileCol = New Collection
        If keywoard = "" Then
            Dim curFileLst = SysAPIObj.GetFileDirectoryList("", ParentId, 1, 500)

            For i As Integer = 0 To curFileLst.FileList.Count - 1
                Dim oneFile As FileAndDirectoryInfo = curFileLst.FileList(i)
                If Not oneFile.FileName.Contains(keywoard) Then Continue For
                If oneFile.FileExtension = ".JPG" Then
                    curBmpCol.Add(oneFile, oneFile.FileName.Replace(".JPG", ""))
                ElseIf oneFile.FileExtension = ".rfa" Then
                    curFileCol.Add(oneFile, oneFile.FileName.Replace(".rfa", ""))
                ElseIf oneFile.FileExtension = ".json" Then
                    curJsonFileCol.Add(oneFile, oneFile.FileName.Replace(".json", ""))
                End If
            Next
        Else
            Dim alltempId = GetAlltempId(DireCol, Me.TabControlType.SelectedTab.Text)
            For Each tempId As String In alltempId
                Dim curFileLst = SysAPIObj.GetFileDirectoryList("", tempId, 1, 500)
                For i As Integer = 0 To curFileLst.FileList.Count - 1
                    Dim oneFile As FileAndDirectoryInfo = curFileLst.FileList(i)
                    If Not oneFile.FileName.Contains(keywoard) Then Continue For
                    If oneFile.FileExtension = ".JPG" Then
                        If Not curBmpCol.Contains(oneFile.FileName.Replace(".JPG", "")) Then curBmpCol.Add(oneFile, oneFile.FileName.Replace(".JPG", ""))
                    ElseIf oneFile.FileExtension = ".rfa" Then
                        If Not curFileCol.Contains(oneFile.FileName.Replace(".rfa", "")) Then curFileCol.Add(oneFile, oneFile.FileName.Replace(".rfa", ""))
                    ElseIf oneFile.FileExtension = ".json" Then
                        If Not curJsonFileCol.Contains(oneFile.FileName.Replace(".json", "")) Then curJsonFileCol.Add(oneFile, oneFile.FileName.Replace(".json", ""))
                    End If
                Next
            Next
        End If

        If curBmpCol.Count > 0 Then
            Dim startIdx As Integer = (curPage - 1) * 10 + 1
            Dim endIdx As Integer = curPage * 10
            If endIdx > curBmpCol.Count Then endIdx = curBmpCol.Count
            For K As Integer = startIdx To endIdx
                Dim oneFile As FileAndDirectoryInfo = CType(curBmpCol(K), FileAndDirectoryInfo)
                ' Previews of matches from other directories are still looked up and cached under
                ' direPath, the folder of the clicked node.
                Dim bmp As Bitmap = GetBmp(direPath, oneFile)
                Dim uc As Control = New UserCtrlFamilyShow
                CType(uc, UserCtrlFamilyShow).Init(True, bmp, oneFile.FileName, oneFile.FileDirectoryParentID)
                Dim rfaPath As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) + "\Family\" + CType(uc, UserCtrlFamilyShow).familyName.Replace(".JPG", "") + ".rfa"
                Dim fle As IO.FileInfo = New IO.FileInfo(rfaPath)
                If fle.Exists Then
                    CType(uc, UserCtrlFamilyShow).BtnLoad.Visible = False
                    CType(uc, UserCtrlFamilyShow).Btn_Create.Visible = True
                End If

                uc.Dock = Windows.Forms.DockStyle.Fill
                AddHandler CType(uc, UserCtrlFamilyShow).DownLoadEvent, AddressOf DownLoadEvent
                AddHandler CType(uc, UserCtrlFamilyShow).CreateElemEvent, AddressOf CreateElemEvent
                AddHandler CType(uc, UserCtrlFamilyShow).DetailsEvent, AddressOf FamilyDetailsEvetn
                uc.Show()
                TableLayoutPnl.Controls.Add(uc)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The .rfa download is requested before the handler is queued. ExternalEvent.Raise only
    ''' requests the call, which Revit runs later in its API context. The event is raised even when
    ''' DownFile finds no .rfa for the name.
    ''' </summary>
    Private Sub DownLoadEvent(ByVal ParentId As String, ByVal filename As String, ByVal userctl As UserCtrlFamilyShow)

        DownFile(ParentId, filename)
        m_Handler.funName = "LoadFamily"
        m_Handler.familyName = filename.Replace(".JPG", "")
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' Queues the handler with funName "Set" for a family whose .rfa is already beside the
    ''' assembly; requires that Init has run.
    ''' </summary>
    Private Sub CreateElemEvent(ByVal filename As String)

        m_Handler.funName = "Set"
        m_Handler.familyName = filename.Replace(".JPG", "")
        m_ExEvent.Raise()
    End Sub
    Private Sub FamilyDetailsEvetn(ByVal ParentId As String, ByVal filename As String, ByVal userctl As UserCtrlFamilyShow)
        ' Widens the form to the full split container so the details panel is visible;
        ' picbClose_Click narrows it again.
        Me.Size = New Size(splCenter.Size.Width + 16, Me.Size.Height)
        filename = filename.Replace(".JPG", "")
        lbFamilyName.Text = filename
        lbTypePath.Text = If(userctl.CurrTreeNode IsNot Nothing, userctl.CurrTreeNode.Text, "")
        ' The card's Image object itself is shown here, which is why ClearCards does not dispose
        ' it.
        picbImg.Image = userctl.PictureBox1.Image
        ' Cleared first so that a previous family's properties do not remain when this one has no
        ' .json or its download fails.
        GridControl1.DataSource = Nothing
        If curJsonFileCol.Contains(filename) AndAlso IsPlainFileName(filename & ".json") Then
            Dim onefileinfo As FileAndDirectoryInfo = CType(curJsonFileCol(filename), FileAndDirectoryInfo)
            Dim downfileinfo As FileDetail = SysAPIObj.GetDownloadFileInfo(onefileinfo.FileID)
            If downfileinfo Is Nothing Then Return
            ' The .json is written straight into DownLoadPath, replacing any earlier download with
            ' the same name, and is then read back as a list of PropertyData.
            Dim filepath = DownLoadPath & "\" & filename & ".json"
            Dim ret As HttpHelpers.RequestResult = HttpHelpers.HttpHelperClient.HttpHelperClientInstance.DowloadFile(downfileinfo.NewTempDownUrl(), filepath, Nothing)
            If Not ret.IsSuccess Then
                MsgBox(ret.Message, , "下载失败")
            Else
                Dim fileText As String = FileHelpClass.FileRead(filepath)
                If Not String.IsNullOrEmpty(fileText) Then
                    GridControl1.DataSource = JsonConvert.DeserializeObject(Of List(Of PropertyData))(fileText)
                    GridView1.ExpandAllGroups()
                End If

            End If
        End If


    End Sub
    ''' <summary>
    ''' Downloads the .rfa matching the card's name into the Family folder beside the assembly,
    ''' where the card-building existence check later finds it. Names missing from curFileCol, or
    ''' that are not bare file names, are ignored, and a failed download shows the service message.
    ''' </summary>
    Private Sub DownFile(ByVal ParentId As String, ByVal filename As String)
        filename = filename.Replace(".JPG", "")
        If curFileCol.Contains(filename) AndAlso IsPlainFileName(filename & ".rfa") Then
            Dim onefileinfo As FileAndDirectoryInfo = CType(curFileCol(filename), FileAndDirectoryInfo)
            Dim downfileinfo As FileDetail = SysAPIObj.GetDownloadFileInfo(onefileinfo.FileID)
            If downfileinfo Is Nothing Then Return

            Dim ret As HttpHelpers.RequestResult = HttpHelpers.HttpHelperClient.HttpHelperClientInstance.DowloadFile(downfileinfo.NewTempDownUrl(), IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) + "\Family\" + filename + ".rfa", Nothing)
            If Not ret.IsSuccess Then
                MsgBox(ret.Message, , "下载失败")
            Else


            End If
        Else
            Return
        End If
    End Sub
    Private Sub TabControlType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TabControlType.SelectedIndexChanged
        If Me.TabControlType.SelectedTab Is Nothing Then Return
        ' A tab's controls are built on its first selection only; later selections reuse them and
        ' just reload the tree. Other handlers find these controls by the names and child
        ' positions given here, so changing them breaks those lookups.
        If Me.TabControlType.SelectedTab.Controls.Count = 0 Then
            Dim sct As SplitContainer = New SplitContainer
            Me.TabControlType.SelectedTab.Controls.Add(sct)
            sct.Dock = Windows.Forms.DockStyle.Fill
            sct.SplitterDistance = 149
            sct.Location = New Point(3, 3)
            sct.Size = New Size(779, 466)
            Dim Pnlclpse As Panel = New Panel
            Pnlclpse.Name = "Panel2"
            Pnlclpse.Height = 28


            sct.Panel1.Controls.Add(Pnlclpse)
            Pnlclpse.Dock = DockStyle.Bottom
            Dim Btnzk As Button = New Button
            Pnlclpse.Controls.Add(Btnzk)
            Btnzk.Text = "展开"
            Btnzk.Location = New Point(4, 3)
            Btnzk.Width = 60
            AddHandler Btnzk.Click, AddressOf Btnzk_Click

            Dim Btnss As Button = New Button()
            Pnlclpse.Controls.Add(Btnss)
            Btnss.Text = "收回"
            Btnss.Width = 60
            Btnss.Location = New Point(82, 3)
            AddHandler Btnss.Click, AddressOf Btnss_Click

            Dim tvFamilyType As TreeView = New TreeView
            tvFamilyType.Name = "TreeViewFamilyType"
            sct.Panel1.Controls.Add(tvFamilyType)
            AddHandler tvFamilyType.AfterExpand, AddressOf TreeViewFamilyType_AfterExpand
            AddHandler tvFamilyType.NodeMouseClick, AddressOf TreeViewFamilyType_NodeMouseClick
            AddHandler tvFamilyType.AfterSelect, AddressOf TreeViewFamilyType_AfterSelect
            AddHandler tvFamilyType.BeforeSelect, AddressOf TreeViewFamilyType_BeforeSelect
            tvFamilyType.Dock = DockStyle.Fill
            tvFamilyType.Location = New Point(0, 0)
            tvFamilyType.Size = New Size(149, 434)
            ' Layout: sct.Panel1 holds the button bar and the tree, and sct.Panel2 holds spCont,
            ' whose Panel1 is the card grid and whose Panel2 is the paging bar.
            Dim spCont As SplitContainer = New SplitContainer
            sct.Panel2.Controls.Add(spCont)
            spCont.Orientation = Orientation.Horizontal
            spCont.Size = New Size(626, 466)

            spCont.Dock = DockStyle.Fill
            spCont.SplitterDistance = 433

            Dim pnlpage As Panel = New Panel
            pnlpage.Name = "panel1"
            pnlpage.Dock = DockStyle.Fill

            spCont.Panel2.Controls.Add(pnlpage)
            Dim layoutPnl As TableLayoutPanel = New TableLayoutPanel
            layoutPnl.Name = "TableLayoutPnl"
            spCont.Panel1.Controls.Add(layoutPnl)
            layoutPnl.Dock = DockStyle.Fill

            ' Five columns of 20% each, so a full page of ten cards fills two rows.
            layoutPnl.ColumnCount = 5
            layoutPnl.AutoScroll = True
            For i As Integer = 0 To layoutPnl.ColumnCount - 1
                Dim col As New ColumnStyle
                col.SizeType = SizeType.Percent
                col.Width = 20
                layoutPnl.ColumnStyles.Add(col)
            Next
            layoutPnl.RowCount = 2


            LoadDirc(DireCol, Me.TabControlType.SelectedTab.Text, tvFamilyType)

        Else
            Dim spCont As SplitContainer = Me.TabControlType.SelectedTab.Controls(0)
            Dim tvFamilyType As TreeView = CType(spCont.Panel1.Controls.Item("TreeViewFamilyType"), TreeView)

            LoadDirc(DireCol, Me.TabControlType.SelectedTab.Text, tvFamilyType)
        End If


    End Sub
    Private Sub TreeViewFamilyType_BeforeSelect(sender As System.Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeViewFamilyType.BeforeSelect
        If e.Node.TreeView.SelectedNode Is Nothing Then Return
        ' Assigning Nothing returns the previous node to the default back color before AfterSelect
        ' highlights the new one.
        e.Node.TreeView.SelectedNode.BackColor = Nothing
    End Sub
    Private Sub TreeViewFamilyType_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFamilyType.AfterSelect
        e.Node.BackColor = Color.FromArgb(51, 153, 255)
    End Sub
    Private Sub TreeViewFamilyType_AfterExpand(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFamilyType.AfterExpand
        If e.Node Is Nothing Then Return
        ' Reloads the expanded node's children from DireCol on every expansion.
        LoadDircNode(DireCol, e.Node)
    End Sub
    Private Sub TreeViewFamilyType_NodeMouseClick(sender As System.Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewFamilyType.NodeMouseClick
        If e.Node Is Nothing Then Return
        ' Only leaf nodes load files; a node with children, or with the unloaded placeholder, is
        ' ignored.
        If e.Node.Nodes.Count > 0 Then Return
        If e.Node.Tag Is Nothing Then Return

        Dim sct As SplitContainer = CType(Me.TabControlType.SelectedTab.Controls.Item(0), SplitContainer)

        Dim spCont As SplitContainer = CType(sct.Panel2.Controls.Item(0), SplitContainer)
        Dim layoutPnl As TableLayoutPanel = CType(spCont.Panel1.Controls.Item("TableLayoutPnl"), TableLayoutPanel)

        Dim pnlpage As Panel = CType(spCont.Panel2.Controls.Item("panel1"), Panel)
        curDirePath = e.Node.Text
        Dim currTreeNode As TreeNode = e.Node
        ' Walks up to the root, prepending each parent's text; e.g. tab A, root B and leaf C give
        ' DownLoadPath\A\B\C, the preview cache folder for C.
        While TypeOf (currTreeNode.Parent) Is TreeNode
            curDirePath = currTreeNode.Parent.Text + "\" + curDirePath
            currTreeNode = currTreeNode.Parent
        End While
        curDirePath = Me.TabControlType.SelectedTab.Text + "\" + curDirePath

        curDirePath = DownLoadPath + "\" + curDirePath
        ' The leaf's Tag holds its directory id, which is used as the parent id when listing its
        ' files.
        curParentId = e.Node.Tag

        LoadFile(e.Node, curParentId, curDirePath, 1, layoutPnl)
        Dim curFileCount As Integer = 0
        If curBmpCol IsNot Nothing Then
            curFileCount = curBmpCol.Count
        End If
        LoadPageUpDown(pnlpage, curBmpCol.Count)

    End Sub
    Private Sub BtnClose_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub txtseach_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtseach.TextChanged

    End Sub
    Private Sub Btnzk_Click(sender As System.Object, e As System.EventArgs)
        Dim btn As Button = CType(sender, Button)
        ' btn.Parent is the button bar, and its parent is sct.Panel1, which also holds the tree.
        Dim tre As TreeView = CType(btn.Parent.Parent.Controls.Item("TreeViewFamilyType"), TreeView)
        tre.ExpandAll()
    End Sub
    Private Sub Btnss_Click(sender As System.Object, e As System.EventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim tre As TreeView = CType(btn.Parent.Parent.Controls.Item("TreeViewFamilyType"), TreeView)
        tre.CollapseAll()
    End Sub
    Private Sub Btnup_Click(sender As System.Object, e As System.EventArgs)
        Dim btn As Button = CType(sender, Button)
        ' The page text box is the fourth control that LoadPageUpDown adds;
        ' btn.Parent.Parent.Parent is spCont, whose Panel1 holds the card grid.
        Dim txi As TextBox = CType(btn.Parent.Controls.Item(3), TextBox)
        Dim layoutPnl As TableLayoutPanel = CType(CType(btn.Parent.Parent.Parent, SplitContainer).Panel1.Controls.Item("TableLayoutPnl"), TableLayoutPanel)

        ' Stops at page 1; otherwise moves back one page within the listing already loaded.
        If txi.Text = 1 Then Return
        txi.Text = (CInt(txi.Text)) - 1
        LoadFileNofresh(curDirePath, CInt(txi.Text), layoutPnl)

    End Sub
    Private Sub Btndown_Click(sender As System.Object, e As System.EventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim txi As TextBox = CType(btn.Parent.Controls.Item(3), TextBox)
        Dim layoutPnl As TableLayoutPanel = CType(CType(btn.Parent.Parent.Parent, SplitContainer).Panel1.Controls.Item("TableLayoutPnl"), TableLayoutPanel)
        ' Stops when the current page text equals the page count kept in the box's Name.
        If txi.Text = txi.Name Then Return
        txi.Text = (CInt(txi.Text)) + 1
        LoadFileNofresh(curDirePath, CInt(txi.Text), layoutPnl)
    End Sub
    Private Sub Btnjump_Click(sender As System.Object, e As System.EventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim txi As TextBox = CType(btn.Parent.Controls.Item(3), TextBox)
        Dim layoutPnl As TableLayoutPanel = CType(CType(btn.Parent.Parent.Parent, SplitContainer).Panel1.Controls.Item("TableLayoutPnl"), TableLayoutPanel)

        Dim page As Integer
        ' Non-numeric or non-positive input is ignored, and a page above the count stored in Name
        ' is refused with a message.
        If Not Integer.TryParse(txi.Text, page) OrElse page < 1 Then Return
        If page > CInt(txi.Name) Then MsgBox("不能超过最大页数", , "提示") : Return
        LoadFileNofresh(curDirePath, page, layoutPnl)
    End Sub
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Search.Click
        ' The search text must start with a letter and contain only letters, digits and
        ' underscores, and a leaf node must have been clicked first.
        If System.Text.RegularExpressions.Regex.IsMatch(txtseach.Text, "^[a-zA-Z][a-zA-Z0-9_]*$") Then
            If curParentId Is Nothing OrElse curDirePath Is Nothing Then
                MessageBox.Show("请选择类型或树！", "提示")
            Else
                Dim sct As SplitContainer = CType(Me.TabControlType.SelectedTab.Controls.Item(0), SplitContainer)
                Dim layoutPnl As TableLayoutPanel = CType(CType(sct.Panel2.Controls.Item(0), SplitContainer).Panel1.Controls.Item("TableLayoutPnl"), TableLayoutPanel)
                ClearCards(layoutPnl)
                LoadselectFile(curParentId, curDirePath, 1, txtseach.Text, layoutPnl)
                Dim spCont As SplitContainer = CType(sct.Panel2.Controls.Item(0), SplitContainer)
                Dim pnlpage As Panel = CType(spCont.Panel2.Controls.Item("panel1"), Panel)
                ' The paging bar is rebuilt for the search results, so the paging buttons then
                ' move through the matches instead of the node's own listing.
                LoadPageUpDown(pnlpage, curBmpCol.Count)
            End If
        Else
            MessageBox.Show("只能是字母或数字！", "提示")
        End If
    End Sub

    Private Sub picbClose_Click(sender As System.Object, e As System.EventArgs) Handles picbClose.Click
        ' Shrinks the form back to the left pane, which hides the details panel.
        Me.Size = New Size(splCenter.Panel1.Size.Width + 16, Me.Size.Height)
    End Sub
End Class
