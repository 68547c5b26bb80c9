' Lets the user export Revit views and sheets to DWG files and then renames the layers in each
' exported DWG by rules from a named export setting. When the form loads it fills a checkable tree
' of views grouped by view type, plus a sheets group. It reads the named settings from a database
' table, or builds a default set from XML if there is none. Export writes one DWG per checked view
' into the folder chosen in the save dialog. ModifyLayer then opens each file and works through
' its entities using the Revit element ids stored in their REVIT xdata. Title blocks, custom rules
' and the main class mapping each move entities to new layers, in that order, before layers that
' are no longer needed are removed and the file is saved over the original.
Imports System.IO
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports Autodesk.Revit.DB
Imports PlaneDrawLib.ModifyExportSet
Imports SqlDbOperating
''' <summary>
''' Form code: the event handlers work on designer controls (a tree list, combo boxes, a split
''' container holding the preview). The Revit document and UI document must be set before the form
''' is shown, because Load uses them at once.
''' </summary>
Public Class ExportSheet
    Public doc As Document
    Public uidoc As UIDocument
    '所有图纸所有设置（Key：设置名称，value所有设置）
    Public AllSetting As New Dictionary(Of String, SettingClass)
    ''' <summary>
    ''' Captured at load so that, after export, the views opened for exporting can be closed while
    ''' this original view stays open.
    ''' </summary>
    Dim nowView As View
    ''' <summary>
    ''' Starts narrow with the preview panel collapsed, builds the tree for the active view, then
    ''' selects the export setting: the one the database marks as selected, or else a default built
    ''' from XML.
    ''' </summary>
    Private Sub ExportSheet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '初始化窗体大小，关闭预览
        Me.Width = 310
        ' The button text doubles as the preview state flag: "预览《" means collapsed. OverView_Click
        ' and TreeList1_FocusedNodeChanged test this exact string, so changing it here means
        ' changing it there too.
        Me.OverView.Text = "预览《"
        Me.SplitContainer1.Panel1Collapsed = True
        '初始化树
        NewUserControlProjectGongJinag.DevOperatingClass.SetTreeListAppearance(Me.TreeList1)
        ' Index 0 is the "current view" mode of SetTreeList, so the first tree holds only the
        ' active view.
        Me.ComboBoxEdit2.SelectedIndex = 0
        SetTreeList()
        ' Assumes the tree has at least one node. In current-view mode the active view normally
        ' produces one, either under the sheets group or under its view type group.
        Me.TreeList1.Nodes(0).Selected = True
        '获取当前视图
        Me.nowView = doc.ActiveView
        If TypeOf (Me.doc.ActiveView) Is ViewSheet Then
            Me.SheetName.Text = "图纸：" & CType(Me.doc.ActiveView, ViewSheet).SheetNumber & "-" & CType(Me.doc.ActiveView, ViewSheet).Name
        Else
            Me.SheetName.Text = "图纸：" & Me.doc.ActiveView.Name
        End If
        '获取出图设置
        Dim listCombo As New List(Of String)
        Dim text As String
        ' Returns the name of the setting the database marks as selected and fills listCombo with
        ' every setting name. An empty result means no row was marked selected, so the code falls
        ' back to the XML default below.
        text = GetDataFromDatabase(listCombo)
        If text <> "" Then
            Me.EXportCombo.Text = text
            ' With a single setting, the combo only gets its text and no dropdown items.
            If listCombo.Count > 1 Then
                For Each str As String In listCombo
                    If Not Me.EXportCombo.Properties.Items.Contains(str) Then Me.EXportCombo.Properties.Items.Add(str)
                Next
            End If
        Else
            Dim dic As New Dictionary(Of String, List(Of DefinitionClass))
            Me.EXportCombo.Text = "默认导出设置"
            ' LoadDataFromXml must supply the keys 建筑, 结构, 注释 and 常规, or the indexing on the next
            ' line throws.
            LoadDataFromXml(dic)
            '初始化默认定义种类
            Dim setting3 = New SettingClass(dic("建筑"), dic("结构"), New List(Of DefinitionClass), dic("注释"), dic("常规"), 0, "AutoCAD 2010 DWG")
            AllSetting.Add("默认导出设置", setting3)
        End If
        '保存导出设置
        Me.EXportCombo.Tag = Me.AllSetting
    End Sub

    ''' <summary>
    ''' 预览
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub OverView_Click(sender As Object, e As EventArgs) Handles OverView.Click
        ' Toggles the preview. On opening, a group node (string Tag) previews the document's
        ' active view, and a view node (ElementId Tag) previews that view.
        If Me.OverView.Text = "预览《" Then
            Me.OverView.Text = "预览》"
            Me.Width = 1170
            Me.SplitContainer1.Panel1Collapsed = False
            Me.SplitContainer1.SplitterDistance = 850
            If TypeOf (Me.TreeList1.FocusedNode.Tag) Is String Then
                If Me.ElementHost1.Child IsNot Nothing Then
                    ' The old PreviewControl is disposed before a new one replaces it, so only one
                    ' preview control is alive at a time.
                    CType(Me.ElementHost1.Child, PreviewControl).Dispose()
                    Me.ElementHost1.Child = New PreviewControl(Me.doc, Me.doc.ActiveView.Id)
                Else
                    Me.ElementHost1.Child = New PreviewControl(Me.doc, Me.doc.ActiveView.Id)
                End If
            Else
                If Me.ElementHost1.Child IsNot Nothing Then
                    CType(Me.ElementHost1.Child, PreviewControl).Dispose()
                    Me.ElementHost1.Child = New PreviewControl(Me.doc, CType(Me.TreeList1.FocusedNode.Tag, ElementId))
                Else
                    Me.ElementHost1.Child = New PreviewControl(Me.doc, CType(Me.TreeList1.FocusedNode.Tag, ElementId))
                End If
            End If
        Else
            ' Collapsing only hides the panel. The existing PreviewControl stays in ElementHost1
            ' until a later open or export replaces it.
            Me.Width = 310
            Me.OverView.Text = "预览《"
            Me.SplitContainer1.Panel1Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' 选择节点
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        ' Propagates the new check state down to descendants and up to ancestors through the
        ' shared DevExpress helper.
        NewUserControlProjectGongJinag.DevOperatingClass.SetCheckedChildNodes(e.Node, e.Node.CheckState)
        NewUserControlProjectGongJinag.DevOperatingClass.SetCheckedParentNodes(e.Node, e.Node.CheckState)
        Dim sele = Me.TreeList1.Selection
        ' When several rows are selected, checking one applies the same state to all of them, so a
        ' multi-selection can be checked in one click.
        If sele.Count > 1 Then
            For Each nod In sele
                nod.Checked = e.Node.CheckState
            Next
        End If
    End Sub
    Private Sub ComboBoxEdit2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit2.SelectedIndexChanged
        SetTreeList()
    End Sub
    ''' <summary>
    ''' Rebuilds the tree from scratch for the mode in ComboBoxEdit2. 0 is the active view, 1 is
    ''' sheets only, 2 is views only, 3 is both. Group nodes carry their name as a String Tag and
    ''' leaf nodes carry the view's ElementId. The preview and export handlers rely on this to tell
    ''' the two apart.
    ''' </summary>
    Private Sub SetTreeList()
        Dim listSheet As New List(Of Element)
        Dim listView As New List(Of Element)
        If Me.ComboBoxEdit2.SelectedIndex = 1 Then
            '仅图纸
            listSheet = New FilteredElementCollector(Me.doc).OfClass(GetType(ViewSheet)).ToElements.ToList
        ElseIf Me.ComboBoxEdit2.SelectedIndex = 2 Then
            '仅视图
            For Each e In New FilteredElementCollector(Me.doc).OfClass(GetType(View)).ToElements
                Dim va As View = e
                ' Only views whose SupportsRevealConstraints is true are listed. Views for which
                ' it is false are left out of the tree.
                If Not va.SupportsRevealConstraints Then
                Else
                    listView.Add(va)
                End If
            Next
        ElseIf Me.ComboBoxEdit2.SelectedIndex = 3 Then
            '视图和图纸
            listSheet = New FilteredElementCollector(Me.doc).OfClass(GetType(ViewSheet)).ToElements.ToList
            For Each e In New FilteredElementCollector(Me.doc).OfClass(GetType(View)).ToElements
                Dim va As View = e
                If Not va.SupportsRevealConstraints Then
                Else
                    listView.Add(va)
                End If
            Next
        ElseIf Me.ComboBoxEdit2.SelectedIndex = 0 Then
            '当前视图
            listSheet.Add(Me.doc.ActiveView)
            ' The active view is always put in listSheet, but the loop below only adds it if it
            ' really is a ViewSheet. Any other view goes to listView instead.
            If TypeOf Me.doc.ActiveView Is ViewSheet Then
            Else
                listView.Add(Me.doc.ActiveView)
            End If
        End If
        ' Clearing the nodes drops any check marks, so switching mode discards the previous
        ' selection.
        Me.TreeList1.Nodes.Clear()
        '三维视图
        Dim dic As New Dictionary(Of String, List(Of Element))
        ' These four group keys are created up front. Any other view type name gets its own key on
        ' demand below, and empty groups never become nodes.
        dic.Add("三维视图", New List(Of Element))
        '楼层平面
        dic.Add("楼层平面", New List(Of Element))
        '结构平面
        dic.Add("结构平面", New List(Of Element))
        '建筑立面
        dic.Add("建筑立面", New List(Of Element))
        For Each by As Element In listView
            ' Views are grouped by the name of their view type element. A view whose type id gives
            ' no element is left out of the tree.
            Dim cc As Element = Me.doc.GetElement(by.GetTypeId)
            If cc Is Nothing Then Continue For
            If Not dic.ContainsKey(cc.Name) Then
                dic.Add(cc.Name, New List(Of Element))
            End If
            dic(cc.Name).Add(by)
        Next

        For Each key In dic.Keys
            If dic(key).Count > 0 Then
                ' Root group node, with the group name as its String Tag. Its children carry the
                ' ElementId that export and preview read back.
                Dim childNodes = TreeList1.AppendNode(New Object() {key}, -1, key)
                For Each tt In dic(key)
                    TreeList1.AppendNode(New Object() {tt.Name}, childNodes, tt.Id)
                Next
            End If
        Next
        ' The sheets group is always created first and removed again at the end if nothing was
        ' added under it.
        Dim juli = TreeList1.AppendNode(New Object() {"图纸视图"}, -1, "图纸视图")
        For Each la As Element In listSheet
            ' Filters out a non-sheet active view, which in mode 0 was also put into listSheet.
            If Not TypeOf la Is ViewSheet Then Continue For
            Dim sheet As ViewSheet = la
            ' Searches every node for the one showing "图纸视图". Only juli has that text, so each
            ' sheet is appended once, labelled "number-name".
            For Each tree As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.GetNodeList
                If tree.GetDisplayText(0) = "图纸视图" Then
                    TreeList1.AppendNode(New Object() {sheet.SheetNumber & "-" & la.Name}, tree, la.Id)
                End If
            Next
        Next
        ' Removes the sheets group when it is empty, for example in mode 2 or when the active view
        ' is not a sheet.
        If juli.Nodes.Count = 0 Then TreeList1.DeleteNode(juli)
        Me.TreeList1.ExpandAll()
    End Sub

    ''' <summary>
    ''' 展开
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub expand_Click(sender As Object, e As EventArgs) Handles expand.Click
        Me.TreeList1.ExpandAll()
    End Sub

    ''' <summary>
    ''' 收缩
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub shrink_Click(sender As Object, e As EventArgs) Handles shrink.Click
        Me.TreeList1.CollapseAll()
    End Sub

    ''' <summary>
    ''' 全选
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub selectAll_Click(sender As Object, e As EventArgs) Handles selectAll.Click
        Me.TreeList1.CheckAll()
    End Sub

    ''' <summary>
    ''' 全不选
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ClearAll_Click(sender As Object, e As EventArgs) Handles ClearAll.Click
        Me.TreeList1.UncheckAll()
    End Sub

    ''' <summary>
    ''' 单机改变预览视图
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub TreeList1_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged
        ' Refreshes the preview only while it is open and only for view nodes. Group nodes (String
        ' Tag) and a null node leave the current preview as it is.
        If e.Node Is Nothing Then
            Exit Sub
        End If
        If Me.OverView.Text = "预览《" Then
            Exit Sub
        End If
        If TypeOf (e.Node.Tag) Is String Then
            Exit Sub
        End If
        ' Safe to read as an ElementId here because group nodes have already returned above.
        Dim viewId As ElementId = e.Node.Tag
        Me.SheetName.Text = "图纸：" & Me.TreeList1.FocusedNode.GetDisplayText(0)
        If Me.ElementHost1.Child IsNot Nothing Then
            CType(Me.ElementHost1.Child, PreviewControl).Dispose()
            Me.ElementHost1.Child = New PreviewControl(Me.doc, viewId)
        Else
            Me.ElementHost1.Child = New PreviewControl(Me.doc, viewId)
        End If
    End Sub


    ''' <summary>
    ''' 导出设置
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' Opens the settings editor on the shared AllSetting dictionary, preselecting the setting
        ' named in the combo.
        Dim form As New ModifyExportSet
        form.AllSetting = Me.AllSetting
        form.selectedNode = Me.EXportCombo.Text
        If form.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' On OK the editor's dictionary becomes the export source. The combo text takes the
            ' editor's focused node, and the combo items are rebuilt from its tree node texts with
            ' duplicates skipped.
            Me.EXportCombo.Tag = form.AllSetting
            Me.EXportCombo.Text = form.TreeList1.FocusedNode.GetDisplayText(0)
            Me.EXportCombo.Properties.Items.Clear()
            For Each node In form.TreeList1.GetNodeList
                If Not Me.EXportCombo.Properties.Items.Contains(node.GetDisplayText(0)) Then EXportCombo.Properties.Items.Add(node.GetDisplayText(0))
            Next
        End If
    End Sub

    ''' <summary>
    ''' 读取数据库
    ''' </summary>
    ''' <param name="listCombo"></param>
    Private Function GetDataFromDatabase(ByVal listCombo As List(Of String)) As String
        ' Loads every row of the export setting table. Each row is one DefinitionClass that
        ' belongs to setting SettingName and tab TabType. The rows are grouped into setting name,
        ' then tab, then list of definitions, and each group becomes a SettingClass in AllSetting.
        Dim qStr As String = "select * from pub_cpt_class_ExportSetting"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(qStr, ds, Nothing)
        Dim dicAll As New Dictionary(Of String, Dictionary(Of String, List(Of DefinitionClass)))
        Dim dicSel As New Dictionary(Of String, SqlSel)
        Dim selName As String = ""
        If ds IsNot Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    For Each dre As DataRow In ds.Tables(0).Rows
                        ' If several rows carry IsSelected = 1, the last one read decides the
                        ' returned name.
                        If dre("IsSelected") = 1 Then
                            selName = dre("SettingName")
                        End If
                        If Not dicAll.ContainsKey(dre("SettingName")) Then
                            Dim ke As New Dictionary(Of String, List(Of DefinitionClass))
                            dicAll.Add(dre("SettingName"), ke)
                        End If
                        If Not dicAll(dre("SettingName")).ContainsKey(dre("TabType")) Then
                            dicAll(dre("SettingName")).Add(dre("TabType"), New List(Of DefinitionClass))
                        End If
                        ' CAD version and colour mode are taken from the first row seen for each
                        ' setting name. Later rows of that setting do not change them.
                        If Not dicSel.ContainsKey(dre("SettingName")) Then
                            Dim sql As New SqlSel
                            sql.CadVersion = dre("CadVersion")
                            sql.ColorSet = dre("ColorSet")
                            dicSel.Add(dre("SettingName"), sql)
                        End If
                        Dim def As New DefinitionClass
                        def.AnnotationStyle = dre("AnnotationStyle")
                        def.Style = dre("Style")
                        def.Number = dre("Number")
                        def.ComponentStyle = dre("ComponentStyle")
                        def.LineHatchName = dre("LineHatchName")
                        def.FillHatch = dre("FillHatch")
                        ' Stored colours "0" and "-1" mean "no colour" and become an empty Color.
                        ' The export code treats ToArgb values 0 and -1 the same way and falls
                        ' back to the layer's original colour. Any other value is read as an ARGB
                        ' integer.
                        If dre("PatchColor") = "0" OrElse dre("PatchColor") = "-1" Then
                            def.PatchColor = Nothing
                        Else
                            def.PatchColor = System.Drawing.Color.FromArgb(dre("PatchColor"))
                        End If
                        def.Major = dre("Major")
                        def.Prefix = dre("Prefix")
                        def.Rules = dre("Rules")
                        def.Keyword = dre("Keyword")
                        ' Rows are appended in table order, which matters because GetNewName and
                        ' SetDefLayer take the first or last match in list order.
                        dicAll(dre("SettingName"))(dre("TabType")).Add(def)
                    Next
                End If
            End If
        End If
        For Each key In dicAll.Keys
            listCombo.Add(key)
        Next
        '初始化所有定义种类
        Me.AllSetting.Clear()
        ' Rebuilds AllSetting from scratch. Every setting needs rows for the tabs 建筑, 结构, 注释 and
        ' 常规, or the indexing in the constructor call throws KeyNotFoundException. The 自定义 tab is
        ' optional and becomes Nothing when absent.
        For Each key In dicAll.Keys
            Dim customList As New List(Of DefinitionClass)
            If Not dicAll(key).ContainsKey("自定义") Then
                customList = Nothing
            Else
                customList = dicAll(key)("自定义")
            End If
            Dim setting = New SettingClass(dicAll(key)("建筑"), dicAll(key)("结构"), customList, dicAll(key)("注释"), dicAll(key)("常规"), dicSel(key).ColorSet, dicSel(key).CadVersion)
            Me.AllSetting.Add(key, setting)
        Next
        ' An empty string here makes the Load handler fall back to the XML default setting.
        Return selName
    End Function

    ''' <summary>
    ''' 导出
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ExportS_Click(sender As Object, e As EventArgs) Handles ExportS.Click
        ' Checked group nodes (level 0) are skipped, so only leaf views go to export. Their
        ' ElementId Tag is the key and their display text is the value.
        Dim listNode = Me.TreeList1.GetAllCheckedNodes
        If listNode.Count = 0 Then
            MsgBox("请选择需要导出的视图", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Dim dicTion As New Dictionary(Of ElementId, String)
        For Each node In listNode
            If node.Level = 0 Then
            Else
                dicTion.Add(node.Tag, node.GetDisplayText(0))
            End If
        Next
        ' The combo text must be a key in the dictionary held in Tag. A name typed by hand that
        ' matches no setting throws here.
        Dim dataPre = CType(Me.EXportCombo.Tag, Dictionary(Of String, SettingClass))(Me.EXportCombo.Text)
        GetDefaultExportDWGSettings(dataPre, dicTion)
    End Sub


    ''' <summary>
    ''' 导出图纸
    ''' </summary>
    ''' <param name="dataPre">默认设置</param>
    ''' <param name="dicTion">导出名称</param>
    ''' <param name="str">默认设置名称</param>
    Private Sub GetDefaultExportDWGSettings(ByVal dataPre As SettingClass, ByVal dicTion As Dictionary(Of ElementId, String), Optional ByVal str As String = "默认设置")
        ' Asks for a target through a save dialog with the setting's CAD version preselected,
        ' builds the DWG options for the chosen version, then exports each view in turn.
        ' Afterwards it closes the views it opened and offers to open the output folder.
        Dim setT As String = dataPre._CadVersion
        Dim sfd As New System.Windows.Forms.SaveFileDialog()
        ' Maps the dialog's 1-based FilterIndex to a version string and back. For example, a
        ' setting of "AutoCAD 2013 DWG" preselects index 3, and picking entry 2 exports as
        ' "AutoCAD 2007 DWG".
        Dim dicVersion As New Dictionary(Of Integer, String)
        dicVersion.Add(1, "AutoCAD 2010 DWG")
        dicVersion.Add(2, "AutoCAD 2007 DWG")
        dicVersion.Add(3, "AutoCAD 2013 DWG")
        dicVersion.Add(4, "AutoCAD 2018 DWG")
        Dim settings2 As String = ""
        Dim op As New DWGExportOptions
        ' The filter list depends on the default FileVersion of a new DWGExportOptions. When that
        ' default is R2010, the 2018 entry is left out and only three entries are offered.
        Select Case op.FileVersion
            Case ACADVersion.R2010
                settings2 = "AutoCAD 2010 DWG(*.dwg)||AutoCAD 2007文件(*.dwg)||AutoCAD 2013文件(*.dwg)|"
            Case Else
                settings2 = "AutoCAD 2010 DWG(*.dwg)||AutoCAD 2007文件(*.dwg)||AutoCAD 2013文件(*.dwg)||AutoCAD 2018文件(*.dwg)|"
        End Select
        sfd.Title = "导出Dwg"
        sfd.Filter = settings2
        For Each key In dicVersion.Keys
            If dicVersion(key) = setT Then sfd.FilterIndex = key
        Next
        sfd.FileName = "示例BIM出图-导出图纸"
        Dim opRevit2010 = New DWGExportOptions()
        ' Cancel ends here, before any view is activated or exported.
        If sfd.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        Dim versionstr As String = ""
        For Each key In dicVersion.Keys
            If sfd.FilterIndex = key Then
                versionstr = dicVersion(key)
            End If
        Next
        ' GetDwgSteeing takes opRevit2010 ByRef and replaces it with a fully configured options
        ' object. The instance created above is therefore not the one used for export.
        GetDwgSteeing(Me.doc, versionstr, opRevit2010, dataPre)
        ' The chosen file name is passed to ExportDWG as a folder path. Each view is written into
        ' that folder as its own "prefix-name.dwg" file.
        Dim pathFileLast As String = sfd.FileName
        Dim tishi As String = ""
        Dim listTree = uidoc.GetOpenUIViews
        '导出
        For ir As Integer = 0 To dicTion.Count - 1
            Dim eleid = dicTion.Keys(ir)
            Dim shortName = dicTion(eleid)
            Dim vvv As View = doc.GetElement(eleid)
            Dim bol As Boolean = False
            ' If the sheet about to be exported is the one on show in the preview, the preview is
            ' switched to the active view first (bol remembers this). It is switched back to the
            ' sheet after the export.
            If TypeOf (vvv) Is ViewSheet Then
                If Me.ElementHost1.Child IsNot Nothing Then
                    If TypeOf (Me.doc.GetElement(CType(Me.ElementHost1.Child, PreviewControl).ViewId)) Is ViewSheet And CType(Me.ElementHost1.Child, PreviewControl).ViewId = vvv.Id Then
                        CType(Me.ElementHost1.Child, PreviewControl).Dispose()
                        Me.ElementHost1.Child = New PreviewControl(Me.doc, Me.doc.ActiveView.Id)
                        bol = True
                    End If
                End If
            End If
            ' Each view is made the active UI view before its export. The closing step below
            ' depends on this, because it closes the views opened this way.
            uidoc.ActiveView = vvv
            Try
                ' A failed view is reported in a message box and the loop moves on to the next
                ' view. The final message still says the export succeeded.
                ExportDWG(Me.doc, eleid, opRevit2010, pathFileLast, tishi, dataPre)
            Catch ex As Exception
                MsgBox("导出失败,原因：" & ex.Message & ex.StackTrace, MsgBoxStyle.OkOnly, "提示")
            End Try
            If Me.ElementHost1.Child IsNot Nothing And bol = True Then
                CType(Me.ElementHost1.Child, PreviewControl).Dispose()
                Me.ElementHost1.Child = New PreviewControl(Me.doc, eleid)
            End If
        Next

        '关闭窗口
        Dim listView = uidoc.GetOpenUIViews
        ' Closes every open view that was exported, except the view that was active when the form
        ' loaded.
        For Each k In listView
            If nowView.Id.ToString = k.ViewId.ToString Then
            ElseIf dicTion.ContainsKey(k.ViewId) Then
                k.Close()
            End If
        Next
        Dim dialog = MsgBox("导出成功！是否打开打开路径文件夹", MsgBoxStyle.YesNo, "提示")
        If dialog = MsgBoxResult.Yes Then
            ' tishi holds the full path of the last exported file. Every segment except the last
            ' is joined back with trailing backslashes, so "X\Y\Z.dwg" opens Explorer at "X\Y\".
            Dim arr = tishi.Split("\")
            Dim str1 = ""
            For j As Integer = 0 To arr.Length - 2
                str1 = str1 & arr(j) & "\"
            Next
            str1 = str1.TrimEnd()
            Dim lastFilePath = str1
            System.Diagnostics.Process.Start("explorer.exe", lastFilePath)
            Exit Sub
        Else
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' 导出构件
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="eleid">视图</param>
    ''' <param name="dwgOptions">DWG导出设置</param>
    ''' <param name="pathName">文件夹路径</param>
    ''' <param name="fileRoad">完整路径</param>
    ''' <param name="dataPre">常规设置</param>
    Private Sub ExportDWG(doc As Document, eleid As ElementId, dwgOptions As DWGExportOptions, pathName As String, ByRef fileRoad As String, dataPre As SettingClass)
        ' Exports one view to a single DWG file. Sheets are named "sheet number-view name" and
        ' other views "view type name-view name". The full path is returned through fileRoad, and
        ' the layers are then rewritten in that same file.
        Dim vvv As View = doc.GetElement(eleid)
        Dim ListView As New List(Of ElementId)
        ListView.Add(eleid)
        ' Creates the target folder when it is missing. Any failure is swallowed, so a bad path
        ' only surfaces when doc.Export fails.
        If Not Directory.Exists(pathName) Then
            Try
                Dim path As DirectoryInfo = Directory.CreateDirectory(pathName)
            Catch ex As Exception
            End Try
        End If
        Dim shee As String = ""
        Dim v2 = vvv.Name
        ' Path separators in the view name become "-" so the name stays a single file name
        ' segment.
        If vvv.Name.Contains("/") Then v2 = vvv.Name.Replace("/", "-")
        If vvv.Name.Contains("\") Then v2 = vvv.Name.Replace("\", "-")

        If TypeOf (vvv) Is ViewSheet Then
            shee = CType(vvv, ViewSheet).SheetNumber
            fileRoad = pathName & "\" & shee & "-" & v2 & ".dwg"
            ' Sheet export errors, like view export errors, reach the caller's message box.
            Try
                doc.Export(Path.GetDirectoryName(fileRoad), Path.GetFileNameWithoutExtension(fileRoad), ListView, dwgOptions)
            Catch ex As Exception
                Throw
            End Try

        Else
            ' Non-sheet views use their view type element's name as the file prefix, which
            ' requires the view to have a type.
            shee = doc.GetElement(vvv.GetTypeId).Name
            fileRoad = pathName & "\" & shee & "-" & v2 & ".dwg"
            doc.Export(Path.GetDirectoryName(fileRoad), Path.GetFileNameWithoutExtension(fileRoad), ListView, dwgOptions)

        End If
        ' Runs only when the export above did not throw, and it edits the file just written.
        ModifyLayer(fileRoad, dataPre)
    End Sub

    ''' <summary>
    ''' 修改
    ''' </summary>
    ''' <param name="FileRoad"></param>
    ''' <param name="dataPre"></param>
    ''' <remarks></remarks>
    Private Sub ModifyLayer(ByVal fileRoad As String, dataPre As SettingClass)
        ' Rewrites layers in the exported DWG. It indexes the document's element types and
        ' families, records the original layer colours and moves title block entities, then
        ' applies custom rules. After that it walks the current space and moves each entity that
        ' has a Revit element id to the layer named by the setting, then removes source layers
        ' that are now empty and saves.
        Dim listName As New List(Of String)
        Dim eleList = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements.ToList
        ' Ids of every element type. An xdata id found here is itself a type, not a placed
        ' element, and is skipped in the loop.
        Dim listElementId As List(Of Integer) = eleList.Select(Function(E) E.Id.IntegerValue).ToList
        Dim familyTypeList = New FilteredElementCollector(doc).OfClass(GetType(Family)).ToElements.ToList
        '保存分类信息
        Dim dicClassNameDic As New Dictionary(Of Integer, String)
        '保存尖括号里面的信息
        Dim dicFamilyNameDic As New Dictionary(Of Integer, String)
        '保存族信息(包括尖括号和类别)
        Dim dicFamilySymbolNameDic As New Dictionary(Of Integer, String)
        '保存类别名称
        Dim dicClassName As New Dictionary(Of Integer, String)
        Dim litss As New List(Of String)
        ' Fills four maps by integer id: type to 构件类型 class name, family to family name, type to
        ' type name, and type to category name. litss is filled with the distinct family names.
        GetEleDic(eleList, familyTypeList, dicClassNameDic, dicFamilyNameDic, dicFamilySymbolNameDic, dicClassName, litss)
        '设置是否按颜色出图
        Dim isColor = False
        ' ColorSet 0 means colour mode. Layers get the configured RGB and entities are set to
        ' ByLayer. Any other value keeps the original layer colours.
        If dataPre._ColorSet = 0 Then
            isColor = True
        Else
            isColor = False
        End If
        '打开文件
        Dim db = New MxDrawXLib.MxDrawDatabase()
        ' Opened with an empty password. Every later change is made to this in-memory database and
        ' written by SaveAs at the end.
        db.ReadDwgFile(fileRoad, "")

        '获取块表迭代器
        Dim blockTableIter = db.CurrentSpace.NewIterator()
        '遍历块表找出所有实体,包括块引用的实体
        Dim listAllNewLayer As New List(Of String)
        Dim listId As New List(Of Integer)
        '[before导出前所有图层字典]-[key:图层名字,value:颜色]
        Dim dicBeforeExportAllLayer As New Dictionary(Of String, MxDrawXLib.MxDrawMcCmColor)
        ' Must run before any relayering. It snapshots the colour of every original layer, which
        ' is the fallback when no colour applies, and it also moves title block entities to the 图框
        ' layer.
        GetTheBefore(dicBeforeExportAllLayer, db, dataPre, isColor, listAllNewLayer)
        '获取板底筋ID
        Dim listBottomID As New List(Of ElementId)
        ' Collects the member ids of every 板底筋 group. Text notes and detail lines among them are
        ' later classed as 吊筋及附加箍筋.
        Dim listBottom = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(doc, "板底筋")
        For ik = 0 To listBottom.Count - 1
            If TypeOf (listBottom(ik)) Is Group Then
                listBottomID.AddRange(CType(listBottom(ik), Group).GetMemberIds)
            End If
        Next
        '如果有自定义筛选  必须是族符号
        If dataPre._DefinitionClass IsNot Nothing Then
            ' Custom rules run before the main pass. The ids they handle go into listId, and the
            ' main pass skips those ids so the custom layer is not overwritten.
            If dataPre._DefinitionClass.Count > 0 Then
                SetDefLayer(listId, dicFamilyNameDic, dicFamilySymbolNameDic, dataPre, db, dicBeforeExportAllLayer, listAllNewLayer, isColor, litss)
            End If
        End If
        ' Visits each entity of the current space. An entity without numeric REVIT xdata keeps its
        ' layer.
        Do Until blockTableIter.Done
            Dim ent = blockTableIter.GetEntity

            Dim antName As String = ent.Layer
            ' Each numeric xdata string is tried as a Revit element id. The first one that yields
            ' a layer name relayers the entity and ends the inner loop.
            Dim resRevit = ent.GetXData("REVIT")

            Dim id As String = Nothing
            For i As Integer = 0 To resRevit.Count - 1
                If resRevit.AtString(i) = "" OrElse resRevit.AtString(i) Is Nothing Then Continue For
                If Not IsNumeric(resRevit.AtString(i)) Then Continue For
                Dim bol = False
                Dim bol2 = False
                Dim bol3 = False
                Dim idIntW = CType(resRevit.AtString(i), Integer)
                ' Ids already taken by a custom rule and negative ids are skipped.
                If listId.Contains(idIntW) Then Continue For
                If idIntW < 0 Then Continue For
                Dim eleid = doc.GetElement(New ElementId(idIntW))
                If eleid Is Nothing Then Continue For
                Dim name As String = ""
                If TypeOf (eleid) Is ElementType Then
                Else
                    If eleid.Category Is Nothing Then
                    Else
                        name = eleid.Category.Name
                        ' A fixed category id marks the element for the 详图索引 class.
                        If eleid.Category.Id.ToString = "-2000278" Then bol2 = True
                    End If
                End If
                If TypeOf eleid Is Dimension Then
                    '标注
                    bol = JudgeIsGrid(eleid)
                End If
                ' Only text notes and detail lines that belong to a 板底筋 group are flagged. bol3
                ' lets them through even when their type is in neither class map.
                If TypeOf eleid Is TextNote OrElse TypeOf eleid Is DetailLine Then
                    If listBottomID.Contains(eleid.Id) Then bol3 = True
                End If
                ' Skips ids that name element types. The lookups below need a placed element,
                ' whose own id is then swapped for its type id.
                If listElementId.Contains(idIntW) Then Continue For     '包含判断
                Dim ele = doc.GetElement(New ElementId(idIntW))
                If ele Is Nothing Then Continue For     '过滤
                ' From here idIntW is the type id, and every map below is keyed by type id.
                idIntW = doc.GetElement(New ElementId(idIntW)).GetTypeId.IntegerValue
                ' Precedence of the class name: a dimension on a grid (轴网标注), then a 板底筋 group
                ' member, then the fixed category, then the type's 构件类型 class, then the type name.
                If dicClassNameDic.ContainsKey(idIntW) OrElse dicFamilySymbolNameDic.ContainsKey(idIntW) OrElse bol3 Then
                    Dim classNameStr As String = ""
                    If bol = True Then
                        classNameStr = "轴网标注"
                    ElseIf bol3 = True Then
                        classNameStr = "吊筋及附加箍筋"
                    ElseIf bol2 = True Then
                        classNameStr = "详图索引"
                    Else
                        If dicClassNameDic.ContainsKey(idIntW) Then
                            classNameStr = dicClassNameDic(idIntW)
                        ElseIf dicFamilySymbolNameDic.ContainsKey(idIntW) Then
                            classNameStr = dicFamilySymbolNameDic(idIntW)
                        End If
                    End If
                    '图纸构建分类信息
                    Dim listBuildClass As New List(Of String) From {"板面筋", "板温度筋", "板放射筋", "单挑板负筋", "双挑板负筋", "跨板面筋", "跨板受力筋", "板底筋", "柱上板带", "跨中板带", "筏板面筋", "单挑筏板负筋", "双挑筏板负筋", "筏板放射筋", "筏板底筋", "中间层筋"}
                    Dim newclassName As String = ""
                    ' Text in rebar classes is split by content. With class 板底筋, MText "200"
                    ' becomes 板底筋钢筋尺寸 and any non-numeric text becomes 板底筋文字.
                    If TypeOf (ent) Is MxDrawXLib.MxDrawMText AndAlso listBuildClass.Contains(classNameStr) Then
                        Dim str = CType(ent, MxDrawXLib.MxDrawMText).Contents
                        If IsNumeric(str) Then
                            newclassName = classNameStr & "钢筋尺寸"
                        Else
                            newclassName = classNameStr & "文字"
                        End If
                    Else
                        newclassName = classNameStr
                    End If

                    Dim newNameLine = ""
                    Dim newNamePatch = ""
                    Dim newNameColor As System.Drawing.Color
                    Dim lay As New MxDrawXLib.MxDrawLayerTableRecord
                    ' GetTwoName takes the class name ByRef and may replace it with a fallback
                    ' (family name, category from the type map, element category) that did match a
                    ' definition. The checks below see that replaced name.
                    GetTwoName(newNameLine, newNamePatch, newNameColor, newclassName, dataPre, dicClassName, dicFamilyNameDic, idIntW, name)
                    ' Grid text is moved to the grid head (轴网标头) layer names instead of the grid
                    ' line layers.
                    If newclassName = "轴网" AndAlso TypeOf (ent) Is MxDrawXLib.MxDrawMText Then
                        GetNewName(newNameLine, newNamePatch, newNameColor, "轴网标头", dataPre)
                    End If

                    ' Entities whose class resolves to no line layer name keep their layer and
                    ' colour.
                    If newclassName = "" Then
                        Continue For
                    Else
                        If newNameLine = "" Then Continue For
                    End If
                    Dim bolIsArcBlocReference As Boolean = False
                    Dim isCircle As Boolean = False
                    ' Block contents are relayered inside the block definition, so every reference
                    ' to that block shares the change. isCircle comes back true when the block
                    ' held a circle.
                    If TypeOf (ent) Is MxDrawXLib.MxDrawBlockReference Then
                        bolIsArcBlocReference = DealWithBlockReference(ent, eleid, newclassName, newNameLine, newNamePatch, newNameColor, dataPre, listAllNewLayer, db, isColor, dicBeforeExportAllLayer, antName, listName, isCircle)
                    End If
                    Dim Fname As String = ""
                    Dim isHatchLayer As Boolean = False
                    ' Hatches use the fill layer name and all other entities use the line layer
                    ' name.
                    If TypeOf (ent) Is MxDrawXLib.MxDrawHatch Then
                        Fname = newNamePatch
                        isHatchLayer = True
                    ElseIf TypeOf (ent) Is MxDrawXLib.MxDrawLine OrElse TypeOf (ent) Is MxDrawXLib.MxDrawPolyline OrElse TypeOf (ent) Is MxDrawXLib.MxDrawArc OrElse TypeOf (ent) Is MxDrawXLib.MxDrawMText Then
                        Fname = newNameLine
                    Else
                        Fname = newNameLine
                    End If

                    If bol Then Fname = newNameLine
                    ' Empty names and names containing "/" are not used as layer names, and such
                    ' entities keep their layer.
                    If Fname = "" OrElse Fname.Contains("/") Then Continue For

                    '记录所有图层
                    If Not listAllNewLayer.Contains(ent.Layer) Then listAllNewLayer.Add(ent.Layer)
                    '查找新图层,有则赋值,没有则添加
                    If Not db.GetLayerTable.Has(Fname) Then
                        ' The target layer is created on first use and reused afterwards. Its
                        ' colour is set again for each entity placed on it, so the last entity
                        ' decides it.
                        lay = db.GetLayerTable.Add(Fname)
                    Else
                        lay = db.GetLayerTable.GetAt(Fname, True)
                    End If
                    '设置颜色 
                    Dim color As New MxDrawXLib.MxDrawMcCmColor
                    ' The configured colour is used only in colour mode, for non-hatch entities,
                    ' and when the colour is not 0 or -1. Otherwise the target layer copies the
                    ' colour the source layer had before export.
                    If newNameColor.ToArgb <> 0 AndAlso newNameColor.ToArgb <> -1 AndAlso isColor AndAlso Not isHatchLayer Then
                        color.SetRGB(newNameColor.R, newNameColor.G, newNameColor.B)
                        lay.Color = color
                    Else
                        If dicBeforeExportAllLayer.ContainsKey(antName) Then
                            lay.Color = dicBeforeExportAllLayer(antName) '设置为原来的颜色
                        End If
                    End If
                    ' The old layer name was recorded above, so ReMoveNullLayer can erase it once
                    ' it is empty.
                    ent.Layer = Fname
                    ' In colour mode the entity follows its new layer's colour. Hatches and blocks
                    ' holding circles keep their own colour.
                    If Not isHatchLayer And isColor AndAlso Not isCircle Then ent.colorIndex = MxDrawXLib.MCAD_COLOR.mcByLayer

                    '跳出To循环
                    Exit For
                End If
            Next
            ' Advances to the next entity of the current space.
            blockTableIter.Step(True, True)
        Loop
        '删除空图层
        ReMoveNullLayer(db, listAllNewLayer, listName)
        ' Overwrites the exported file, and the numeric argument picks the save format.
        db.SaveAs(fileRoad, 12)
    End Sub

    ''' <summary>
    ''' 块里面的炸开成Line
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DealWithBlockReference(ByVal pEnt As MxDrawXLib.MxDrawEntity, ByVal ele As Autodesk.Revit.DB.Element, ByVal className As String, ByRef lineName As String, ByRef patchName As String, ByRef c As System.Drawing.Color, dataPre As SettingClass, ByRef listName As List(Of String), ByVal db As MxDrawXLib.MxDrawDatabase, isColor As Boolean, dicBefore As Dictionary(Of String, MxDrawXLib.MxDrawMcCmColor), ByVal la As String, ByRef listBlockName As List(Of String), ByRef isCircle As Boolean) As Boolean
        ' Walks the entities inside a block reference's definition and moves each onto a layer for
        ' the given class. Circles go to the grid head layers when the class is 轴网. Lines always
        ' move, arcs only for rebar classes or 门, and hatches prefer the fill name. Original
        ' layers go to listName, new target layers to listBlockName, and the return value is true
        ' if anything moved.
        Dim blkRef = CType(pEnt, MxDrawXLib.MxDrawBlockReference)
        Dim blkIter1 = blkRef.BlockTableRecord.NewIterator
        Dim bolIsBlock = False
        blkIter1.Start(True, True)
        Dim bolIsArc As Boolean = False
        Dim listOldClassName As New List(Of String) From {"板面筋", "板温度筋", "板放射筋", "单挑板负筋", "双挑板负筋", "跨板面筋", "跨板受力筋", "板底筋", "柱上板带", "跨中板带", "筏板面筋", "单挑筏板负筋", "双挑筏板负筋", "筏板放射筋", "筏板底筋", "中间层筋"}
        Do Until blkIter1.Done
            Dim ent2 = blkIter1.GetEntity
            ' The block's line layer name, fill layer name and colour are ByRef, so they carry the
            ' last GetNewName result back to ModifyLayer's loop.
            If TypeOf (ent2) Is MxDrawXLib.MxDrawCircle Then
                '处理弧
                If TypeOf (ent2) Is MxDrawXLib.MxDrawCircle Then
                    ' className is local (ByVal), so the rename to 轴网标头 also applies to the
                    ' block's later entities.
                    If className = "轴网" Then className = "轴网标头"
                    GetNewName(lineName, patchName, c, className, dataPre)
                    If Not listName.Contains(ent2.Layer) Then listName.Add(ent2.Layer)
                    ' Returned ByRef. It makes SetNameAndColor here, and the block reference in
                    ' ModifyLayer, keep their own colour instead of switching to ByLayer.
                    isCircle = True
                    Dim namejj As String = ""
                    namejj = lineName
                    SetNameAndColor(ent2, c, isColor, namejj, dicBefore, la, db, listBlockName, False, isCircle)
                End If
                bolIsArc = True
            ElseIf TypeOf (ent2) Is MxDrawXLib.MxDrawLine Then
                ' Rebar class lines and all other lines are handled the same way: the class's line
                ' layer through SetNameAndColor without hatch handling.
                If listOldClassName.Contains(className) Then
                    '处理直线
                    Dim oldClassName = className
                    If Not listName.Contains(ent2.Layer) Then listName.Add(ent2.Layer)
                    GetNewName(lineName, patchName, c, oldClassName, dataPre)
                    Dim lay As MxDrawXLib.MxDrawLayerTableRecord = Nothing
                    Dim newNamesv = ""
                    newNamesv = lineName
                    SetNameAndColor(ent2, c, isColor, newNamesv, dicBefore, la, db, listBlockName, False, False)
                    bolIsArc = True
                Else
                    If Not listName.Contains(ent2.Layer) Then listName.Add(ent2.Layer)
                    GetNewName(lineName, patchName, c, className, dataPre)
                    Dim lay As MxDrawXLib.MxDrawLayerTableRecord = Nothing
                    Dim newNamesv = ""
                    newNamesv = lineName
                    SetNameAndColor(ent2, c, isColor, newNamesv, dicBefore, la, db, listBlockName, False, False)
                    bolIsArc = True
                End If
            ElseIf TypeOf (ent2) Is MxDrawXLib.MxDrawArc Then
                '处理弧
                If listOldClassName.Contains(className) OrElse className = "门" Then
                    ' Arcs move only for rebar classes or 门, and only when the class resolves to a
                    ' non-empty line name.
                    Dim oldClassName = className
                    If Not listName.Contains(ent2.Layer) Then listName.Add(ent2.Layer)
                    GetNewName(lineName, patchName, c, oldClassName, dataPre)
                    Dim lay As MxDrawXLib.MxDrawLayerTableRecord = Nothing
                    Dim newNamesv = ""
                    newNamesv = lineName
                    If newNamesv <> "" Then
                        SetNameAndColor(ent2, c, isColor, newNamesv, dicBefore, la, db, listBlockName, False, False)
                        bolIsArc = True
                    End If
                End If
            ElseIf TypeOf (ent2) Is MxDrawXLib.MxDrawHatch Then
                '处理hatch
                Dim oldClassName = className
                If Not listName.Contains(ent2.Layer) Then listName.Add(ent2.Layer)
                GetNewName(lineName, patchName, c, oldClassName, dataPre)
                Dim lay As MxDrawXLib.MxDrawLayerTableRecord = Nothing
                Dim newNamesv = ""
                ' Hatches prefer the fill layer name and fall back to the line name.
                If patchName <> "" Then
                    newNamesv = patchName
                Else
                    newNamesv = lineName
                End If
                If newNamesv <> "" Then
                    ' isColor is passed as False and isHatch as True, so a hatch layer always
                    ' takes the colour its source hatch had, stored under the layer name plus
                    ' "Hatch" in GetTheBefore.
                    SetNameAndColor(ent2, c, False, newNamesv, dicBefore, la, db, listBlockName, True, False)
                    bolIsArc = True
                End If
            End If
            blkIter1.Step(True, True)
        Loop
        ' True when at least one entity inside the block was moved to a new layer.
        Return bolIsArc
    End Function

    ''' <summary>
    ''' 设置图层名称和颜色
    ''' </summary>
    ''' <param name="pEnt"></param>
    ''' <param name="c"></param>
    ''' <param name="isColor"></param>
    ''' <param name="layerName"></param>
    ''' <param name="dicBefore"></param>
    ''' <param name="la"></param>
    ''' <param name="db"></param>
    ''' <param name="listName"></param>
    ''' <param name="isHatch"></param>
    ''' <remarks></remarks>
    Private Sub SetNameAndColor(ByVal pEnt As MxDrawXLib.MxDrawEntity, ByVal c As System.Drawing.Color, ByVal isColor As Boolean, layerName As String, dicBefore As Dictionary(Of String, MxDrawXLib.MxDrawMcCmColor), ByVal la As String, ByVal db As MxDrawXLib.MxDrawDatabase, ByRef listName As List(Of String), Optional ByVal isHatch As Boolean = False, Optional isCircle As Boolean = False)
        ' Ensures the target layer exists, colours it, moves the entity onto it, and records it in
        ' listName so ReMoveNullLayer never erases it. The colour is the configured RGB in colour
        ' mode, or else the remembered colour of the source layer.
        Dim lay As MxDrawXLib.MxDrawLayerTableRecord = Nothing
        If Not db.GetLayerTable.Has(layerName) Then
            db.GetLayerTable.Add(layerName)
        End If
        lay = db.GetLayerTable.GetAt(layerName, True)
        Dim color As New MxDrawXLib.MxDrawMcCmColor
        ' Colour 0 or -1, or colour mode off, falls back to the colour recorded for source layer
        ' la before export.
        If c.ToArgb <> 0 And c.ToArgb <> -1 AndAlso isColor Then
            color.SetRGB(c.R, c.G, c.B)
            lay.Color = color
        Else
            ' Hatch colours were stored under the layer name plus "Hatch", so the key is built the
            ' same way here. For example, a hatch on layer "A" is looked up as "AHatch".
            If isHatch Then la = la & "Hatch"
            If dicBefore.ContainsKey(la) Then
                lay.Color = dicBefore(la)
            End If
        End If
        pEnt.Layer = layerName
        ' Target names recorded here protect those layers in ReMoveNullLayer even when they also
        ' appear as source layers.
        If Not listName.Contains(layerName) Then listName.Add(layerName)
        ' Circles keep their own colour index. Every other entity follows its layer.
        If isCircle Then
        Else
            pEnt.colorIndex = MxDrawXLib.MCAD_COLOR.mcByLayer
        End If

    End Sub

    ''' <summary>
    ''' 获取一类构件
    ''' </summary>
    ''' <param name="lineName"></param>
    ''' <param name="patchName"></param>
    ''' <param name="c"></param>
    ''' <param name="className"></param>
    ''' <param name="dataPre"></param>
    ''' <param name="litss"></param>
    ''' <param name="familyNameDic"></param>
    ''' <param name="id"></param>
    ''' <param name="cate"></param>
    ''' <remarks></remarks>
    Private Sub GetTwoName(ByRef lineName As String, ByRef patchName As String, ByRef c As System.Drawing.Color, ByRef className As String, dataPre As SettingClass, ByVal litss As Dictionary(Of Integer, String), ByVal familyNameDic As Dictionary(Of Integer, String), ByVal id As Integer, cate As String)
        ' Tries class names in turn until GetNewName finds a definition. The order is the given
        ' class, then the family name of the type element, then the type's category from the
        ' type-to-category map, then the element's own category name. className is ByRef, so the
        ' caller ends up with the name that matched, or with cate if none did.
        GetNewName(lineName, patchName, c, className, dataPre)
        If lineName = "" AndAlso patchName = "" Then
            ' id is a type id here, so the element is normally an ElementType and its family name
            ' is tried.
            Dim elee = doc.GetElement(New ElementId(id))
            If TypeOf elee Is ElementType Then
                className = CType(elee, ElementType).FamilyName
                GetNewName(lineName, patchName, c, className, dataPre)
            End If
        End If
        If lineName = "" AndAlso patchName = "" Then
            ' litss here is the type-to-category map filled by GetEleDic.
            If litss.ContainsKey(id) Then
                className = litss(id)
                GetNewName(lineName, patchName, c, className, dataPre)
            End If
        End If
        ' Last fallback. If this also finds nothing, both names stay empty and ModifyLayer skips
        ' the entity.
        If lineName = "" AndAlso patchName = "" Then
            className = cate
            GetNewName(lineName, patchName, c, className, dataPre)
        End If

    End Sub

    ''' <summary>
    ''' 处理标注
    ''' </summary>
    ''' <param name="aa"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function JudgeIsGrid(ByVal aa As Dimension) As Boolean
        ' True as soon as any reference of the dimension points at a Grid element. A dimension
        ' between other elements returns False.
        Dim r = aa.References
        For Each ff As Reference In r
            If TypeOf doc.GetElement(ff.ElementId) Is Grid Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 自定义
    ''' </summary>
    ''' <param name="listid"></param>
    ''' <param name="familyNameDic"></param>
    ''' <param name="familySymbolNameDic"></param>
    ''' <param name="dataPre"></param>
    ''' <param name="db"></param>
    ''' <param name="dicBefore"></param>
    ''' <param name="listName"></param>
    ''' <param name="isColor"></param>
    ''' <remarks></remarks>
    Private Sub SetDefLayer(ByRef listid As List(Of Integer), ByVal familyNameDic As Dictionary(Of Integer, String), ByVal familySymbolNameDic As Dictionary(Of Integer, String), dataPre As SettingClass, db As MxDrawXLib.MxDrawDatabase, dicBefore As Dictionary(Of String, MxDrawXLib.MxDrawMcCmColor), ByRef listName As List(Of String), ByVal isColor As Boolean, familyN As List(Of String))
        ' Applies the custom rules. For each definition it rescans the whole current space,
        ' compares each entity's family name (rule contains 族名称) or type name against the
        ' definition's keywords, and moves matching entities to the definition's layer. Matched
        ' ids go into listid so the main pass skips them. An entity matched by several definitions
        ' ends up on the last one's layer.
        Dim blockTableIter = db.CurrentSpace.NewIterator()
        blockTableIter.Start(True, True)
        Dim keylist As New List(Of String)
        Dim fNameList = familySymbolNameDic.Values.ToList
        ' Definitions are applied in list order, each with a fresh scan started below.
        For Each def As DefinitionClass In dataPre._DefinitionClass
            '获取当前自定义需要过滤的dic
            Dim dicDef As New Dictionary(Of Integer, String)
            If def.Rules.Contains("族名称") Then
                keylist = familyN
                dicDef = familyNameDic
            Else
                dicDef = familySymbolNameDic
                keylist = fNameList
            End If

            '遍历获取block
            blockTableIter.Start(True, True)
            ' Same walk as the main pass: the first numeric xdata id that matches the rule
            ' relayers the entity and ends the inner loop.
            Do Until blockTableIter.Done
                Dim ent = blockTableIter.GetEntity
                Dim antName As String = ent.Layer
                Dim resRevit = ent.GetXData("REVIT")

                Dim id As String = Nothing
                For i As Integer = 0 To resRevit.Count - 1
                    If resRevit.AtString(i) = "" OrElse resRevit.AtString(i) Is Nothing Then Continue For
                    If Not IsNumeric(resRevit.AtString(i)) Then Continue For
                    Dim idIntW As Integer = CType(resRevit.AtString(i), Integer)
                    If idIntW < 0 Then Continue For
                    Dim elew = doc.GetElement(New ElementId(idIntW))
                    If elew Is Nothing Then Continue For
                    '找族
                    If TypeOf (elew) Is ElementType Then Continue For
                    Dim idName As String = ""
                    Dim elType As ElementType = doc.GetElement(elew.GetTypeId)
                    If elType Is Nothing Then Continue For
                    ' Rules containing 族名称 match on family name. Any other rule matches on type
                    ' name.
                    If def.Rules.Contains("族名称") Then
                        idName = elType.FamilyName
                    Else
                        idName = elType.Name
                    End If
                    ' Keyword test (substring or exact) on the chosen name. See JudgeIsContians.
                    If Not JudgeIsContians(idName, def) Then Continue For     '包含判断


                    Dim lay As New MxDrawXLib.MxDrawLayerTableRecord

                    Dim theName As String = def.LineHatchName
                    Dim FatchName As String = def.FillHatch
                    Dim theColor As System.Drawing.Color = def.PatchColor
                    Dim la As String = ""
                    ' Hatches and block references go to the fill layer, and everything else to
                    ' the line layer. Custom layer names are used as stored, without the 建筑/结构
                    ' prefix that GetNewName adds.
                    If TypeOf (ent) Is MxDrawXLib.MxDrawHatch OrElse TypeOf (ent) Is MxDrawXLib.MxDrawBlockReference Then
                        la = FatchName
                    ElseIf TypeOf (ent) Is MxDrawXLib.MxDrawLine OrElse TypeOf (ent) Is MxDrawXLib.MxDrawPolyline OrElse TypeOf (ent) Is MxDrawXLib.MxDrawArc Then
                        la = theName
                    ElseIf TypeOf ent Is MxDrawXLib.MxDrawMText Then
                        la = theName
                    Else
                        la = theName
                    End If
                    ' A definition without a fill name sends every entity type to its line layer.
                    If FatchName = "" Then la = theName
                    '查找新图层,有则赋值,没有则添加
                    If Not db.GetLayerTable.Has(la) Then
                        lay = db.GetLayerTable.Add(la)
                    Else
                        lay = db.GetLayerTable.GetAt(la, True)
                    End If
                    If Not listName.Contains(ent.Layer) Then listName.Add(ent.Layer)
                    Dim color As New MxDrawXLib.MxDrawMcCmColor
                    ' The configured colour applies only in colour mode and when it is not 0 or
                    ' -1. In colour mode without a colour, the layer keeps whatever colour it has.
                    If theColor.ToArgb = 0 OrElse theColor.ToArgb = -1 Then
                    Else
                        If Not isColor Then
                        Else
                            color.SetRGB(theColor.R, theColor.G, theColor.B)
                            lay.Color = color
                        End If
                    End If


                    ' Outside colour mode the target layer copies the source layer's colour from
                    ' before export.
                    If Not isColor Then
                        If dicBefore.ContainsKey(antName) Then
                            lay.Color = dicBefore(antName)
                        End If
                    End If
                    ' Recorded before the main pass, so ModifyLayer leaves this element's entities
                    ' on the custom layer.
                    listid.Add(idIntW)
                    ' Unlike the main pass, the entity is always set to ByLayer here, in colour
                    ' mode or not.
                    ent.Layer = la
                    ent.colorIndex = MxDrawXLib.MCAD_COLOR.mcByLayer
                    Exit For
                Next
                blockTableIter.Step(True, True)
            Loop
        Next

    End Sub

    ''' <summary>
    ''' 判读值是否包含某个关键字
    ''' </summary>
    ''' <param name="def"></param>
    ''' <param name="strlist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function JudgeIsContiansL(def As DefinitionClass, ByVal strlist As List(Of String)) As Boolean
        ' Splits Keyword at commas and reports whether any keyword matches the strings in strlist.
        ' With 包含, a keyword matches when it occurs inside any string. With 等于, it matches when
        ' the list holds it exactly.
        Dim judge As Boolean = False
        Dim list = def.Keyword.Split(",")
        For Each key In list
            ' 包含 is checked before 等于, so a rule holding both words uses substring matching.
            If def.Rules.Contains("包含") Then
                For Each str As String In strlist
                    If str.Contains(key) Then
                        judge = True
                        Exit For
                    End If
                Next
            ElseIf def.Rules.Contains("等于") Then
                If strlist.Contains(key) Then
                    judge = True
                    Exit For
                End If
            End If

        Next
        Return judge
    End Function

    ''' <summary>
    ''' 判写某个值是否包含某字段
    ''' </summary>
    ''' <param name="className"></param>
    ''' <param name="def"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function JudgeIsContians(className As String, def As DefinitionClass)
        ' Same keyword test against a single name. For example, Keyword "梁,柱" with rule 包含 matches
        ' "框架梁", and with rule 等于 matches only "梁" or "柱".
        Dim list = def.Keyword.Split(",")
        Dim judge As Boolean = False
        For Each key In list
            ' A rule that contains neither 包含 nor 等于 matches nothing.
            If def.Rules.Contains("包含") Then
                If className.Contains(key) Then
                    judge = True
                    Exit For
                End If
            ElseIf def.Rules.Contains("等于") Then
                If className = key Then
                    judge = True
                    Exit For
                End If
            End If

        Next
        Return judge
    End Function

    ''' <summary>
    ''' 删除新建空图层
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="listName"></param>
    ''' <param name="listBlockName"></param>
    Private Sub ReMoveNullLayer(ByVal db As MxDrawXLib.MxDrawDatabase, ByVal listName As List(Of String), listBlockName As List(Of String))
        ' Erases layers that the relayering passes emptied. It only considers names recorded as
        ' source layers, skips names also used as target layers inside blocks, and skips layers
        ' still holding an entity anywhere in the drawing.
        Dim layerTableIter As MxDrawXLib.MxDrawLayerTableIterator = db.GetLayerTable.NewIterator()
        layerTableIter.Start(True, True)
        ' Computed once, before any erase, from the state left by the relayering passes.
        Dim usedLayers = GetUsedLayers(db)
        Do Until layerTableIter.Done()
            Dim pTblRcd As MxDrawXLib.MxDrawLayerTableRecord = layerTableIter.GetRecord()
            Dim bol = pTblRcd.HasExtensionDictionary
            Dim strLayerName As String = pTblRcd.Name
            ' Only layers recorded as source layers are erased, and a name also used as a target
            ' inside a block, or still used by an entity, is kept.
            If listName.Contains(strLayerName) Then
                If listBlockName.Contains(strLayerName) OrElse usedLayers.Contains(strLayerName) Then
                Else
                    ' Each erased layer is fetched again by name for writing before Erase is
                    ' called.
                    Dim pLayerTblRcd As MxDrawXLib.MxDrawLayerTableRecord = db.GetLayerTable.GetAt(strLayerName, True)
                    pLayerTblRcd.Erase()
                End If
            End If
            layerTableIter.Step(True, True)
        Loop
    End Sub

    ''' <summary>
    ''' Collects the layer name of every entity in every block table record, so entities inside
    ''' block definitions count as uses along with the model and paper space entities.
    ''' </summary>
    Private Function GetUsedLayers(ByVal db As MxDrawXLib.MxDrawDatabase) As List(Of String)
        Dim used As New List(Of String)
        ' The outer loop walks the block records and the inner loop walks each record's entities.
        Dim blkIter As MxDrawXLib.MxDrawBlockTableIterator = db.GetBlockTable.NewIterator
        blkIter.Start(True, True)
        Do Until blkIter.Done()
            Dim recIter As MxDrawXLib.MxDrawBlockTableRecordIterator = blkIter.GetRecord().NewIterator
            recIter.Start(True, True)
            Do Until recIter.Done()
                Dim lName As String = recIter.GetEntity().Layer
                If Not used.Contains(lName) Then used.Add(lName)
                recIter.Step(True, True)
            Loop
            blkIter.Step(True, True)
        Loop
        Return used
    End Function

    ''' <summary>
    ''' 获取非建筑、结构
    ''' </summary>
    ''' <param name="lineName"></param>
    ''' <param name="patchName"></param>
    ''' <param name="c"></param>
    ''' <param name="className"></param>
    ''' <param name="dataPre"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetNewName(ByRef lineName As String, ByRef patchName As String, ByRef c As System.Drawing.Color, ByVal className As String, dataPre As SettingClass)
        '获取结构层和建筑层名前缀
        Dim arcPre As String = ""
        ' Looks up a class name in the setting's three definition lists and writes the matching
        ' line layer name, fill layer name and colour. Nothing is reset, so when no definition
        ' matches, the caller's previous values stay. When several lists match, the later one
        ' wins: structural overrides architectural, and an annotation match overrides the line
        ' name and colour but leaves the fill name.
        Dim structPre As String = ""
        ' Names are formed as prefix-name. For example, architectural prefix "A" and LineHatchName
        ' "WALL" give lineName "A-WALL".
        GetThePreName(dataPre, arcPre, structPre)
        '建筑层
        For Each V As DefinitionClass In dataPre._ArcClass
            ' Architectural and structural definitions are matched on ComponentStyle, and only the
            ' first match in each list counts.
            If V.ComponentStyle = className Then
                c = V.PatchColor
                lineName = arcPre & "-" & V.LineHatchName
                patchName = arcPre & "-" & V.FillHatch
                Exit For
            End If
        Next
        '结构层
        For Each V As DefinitionClass In dataPre._StructClass
            ' A structural match overwrites any architectural result set above.
            If V.ComponentStyle = className Then
                c = V.PatchColor
                lineName = structPre & "-" & V.LineHatchName
                patchName = structPre & "-" & V.FillHatch
                Exit For
            End If
        Next
        '注释
        For Each V As DefinitionClass In dataPre._AnnotationClass
            ' Annotation definitions are matched on AnnotationStyle instead.
            If V.AnnotationStyle = className Then
                Dim patchColor As String = V.LineHatchName
                c = V.PatchColor
                ' The prefix follows the definition's Major. Any other major leaves LineHatchName
                ' unprefixed.
                If V.Major = "建筑" Then
                    lineName = arcPre & "-" & V.LineHatchName
                ElseIf V.Major = "结构" Then
                    lineName = structPre & "-" & V.LineHatchName
                Else

                    lineName = V.LineHatchName
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 获取导出前所有图层 和 所有块Name
    ''' </summary>
    ''' <param name="dicBefore"></param>
    ''' <param name="db"></param>
    ''' <param name="dataPre"></param>
    ''' <param name="listName"></param>
    ''' <remarks></remarks>
    Private Sub GetTheBefore(ByRef dicBefore As Dictionary(Of String, MxDrawXLib.MxDrawMcCmColor), db As MxDrawXLib.MxDrawDatabase, dataPre As SettingClass, isColor As Boolean, ByRef listName As List(Of String))
        ' Runs first on the opened DWG. It records each original layer's colour by name, and each
        ' hatch inside a block under the layer name plus "Hatch". It then moves title block
        ' entities onto the layer GetNewName gives for 图框, adding their old layers to listName for
        ' later cleanup.
        Dim c As System.Drawing.Color
        Dim _LayerTableIter_ As MxDrawXLib.MxDrawLayerTableIterator = db.GetLayerTable.NewIterator()
        _LayerTableIter_.Start(True, True)
        Do Until _LayerTableIter_.Done()
            Dim pTblRcd As MxDrawXLib.MxDrawLayerTableRecord = _LayerTableIter_.GetRecord()
            Dim strLayerName As String = pTblRcd.Name
            ' Only the first colour seen for a name is kept, so later relayering cannot replace
            ' the pre-export colour.
            If Not dicBefore.ContainsKey(strLayerName) Then dicBefore.Add(strLayerName, pTblRcd.Color)
            _LayerTableIter_.Step(True, True)
        Loop
        ' Walks every block record, including block definitions, not just the current space.
        Dim _BlockTableIter_ As MxDrawXLib.MxDrawBlockTableIterator = db.GetBlockTable.NewIterator
        _BlockTableIter_.Start(True, True)
        Do Until _BlockTableIter_.Done()
            Dim pTblRcd As MxDrawXLib.MxDrawBlockTableRecord = _BlockTableIter_.GetRecord()
            Dim _BlockTableRecIter_ As MxDrawXLib.MxDrawBlockTableRecordIterator = pTblRcd.NewIterator
            _BlockTableRecIter_.Start(True, True)
            Do Until _BlockTableRecIter_.Done()
                Dim ent = _BlockTableRecIter_.GetEntity()
                Dim antName As String = ent.Layer
                Dim resRevit = ent.GetXData("REVIT")

                Dim id As String = Nothing
                For i As Integer = 0 To resRevit.Count - 1
                    If resRevit.AtString(i) = "" OrElse resRevit.AtString(i) Is Nothing Then Continue For
                    If Not IsNumeric(resRevit.AtString(i)) Then Continue For
                    Dim idIntW As Integer = CType(resRevit.AtString(i), Integer)
                    ' Ids in this fixed list skip every check below and go straight to the 图框
                    ' layer.
                    Dim listfit As New List(Of Integer) From {"-2000281", "-2000282", "-2000283"}
                    ' Other ids must be non-negative and not a FamilySymbol. The block hatch
                    ' colours are saved before the title block test, so they are recorded for any
                    ' such element.
                    If listfit.Contains(idIntW) Then
                    Else
                        If idIntW < 0 Then Continue For
                        Dim eled As Element = doc.GetElement(New ElementId(idIntW))
                        If TypeOf (eled) Is FamilySymbol Then Continue For
                        '获取块里面所有填充颜色-保存
                        If TypeOf (ent) Is MxDrawXLib.MxDrawBlockReference Then
                            Dim blckIT = CType(ent, MxDrawXLib.MxDrawBlockReference).BlockTableRecord.NewIterator
                            Dim hatchBol = False
                            blckIT.Start(True, True)
                            Do Until blckIT.Done
                                Dim _tblEnt = blckIT.GetEntity()
                                If TypeOf (_tblEnt) Is MxDrawXLib.MxDrawHatch Then
                                    ' Stored under the layer name plus "Hatch", the key
                                    ' SetNameAndColor builds when it restores a hatch layer's
                                    ' colour.
                                    Dim lName = _tblEnt.Layer & "Hatch"
                                    If Not dicBefore.ContainsKey(lName) Then dicBefore.Add(lName, _tblEnt.TrueColor)

                                End If
                                blckIT.Step(True, True)
                            Loop
                        End If

                        '只有classNaem为图框时才保存quarter视图信息(防止之前生成的快里的图纸视图的视图名称重复 把本来的classNaem覆盖)
                        If Not (TypeOf (eled) Is FamilyInstance OrElse TypeOf eled Is ScheduleSheetInstance) Then Exit For
                        ' Only schedule instances that are title block revision schedules, and
                        ' family instances of category 图框, are moved. Any other element type ends
                        ' the scan of this entity.
                        If TypeOf eled Is ScheduleSheetInstance Then
                            Dim schedu As ScheduleSheetInstance = eled
                            If Not schedu.IsTitleblockRevisionSchedule Then
                                Continue For
                            End If
                        End If
                        If TypeOf eled Is FamilyInstance Then
                            Dim familyInst As FamilyInstance = eled
                            ' A family instance in another category passes on to the entity's next
                            ' xdata id.
                            If familyInst.Category.Name <> "图框" Then
                                Continue For
                            End If
                        End If
                    End If
                    Dim newName As String = ""
                    '包含了所有label和quarter类型
                    Dim className As String = "图框"
                    Dim newName2 As String = ""
                    Dim lay As New MxDrawXLib.MxDrawLayerTableRecord
                    ' The 图框 class may resolve to an empty name when no definition matches it. c
                    ' is declared once for the whole method, so a colour from an earlier match
                    ' carries over.
                    GetNewName(newName, newName2, c, className, dataPre)
                    Dim la As String = newName
                    '查找新图层,有则赋值,没有则添加
                    If Not db.GetLayerTable.Has(la) Then
                        lay = db.GetLayerTable.Add(la)
                    Else
                        lay = db.GetLayerTable.GetAt(la, True)
                    End If
                    ' The old layer becomes a candidate for ReMoveNullLayer.
                    If Not listName.Contains(antName) Then listName.Add(antName)
                    Dim color1 As New MxDrawXLib.MxDrawMcCmColor
                    '设置颜色 
                    If c.ToArgb = 0 OrElse c.ToArgb = -1 Then
                    Else
                        If Not isColor Then
                        Else
                            color1.SetRGB(c.R, c.G, c.B)
                            lay.Color = color1
                        End If
                    End If
                    ' Outside colour mode the title block layer copies the source layer's
                    ' pre-export colour.
                    If Not isColor Then
                        If dicBefore.ContainsKey(antName) Then
                            lay.Color = dicBefore(antName)
                        End If
                    End If

                    ' The entity's colour index is not touched here, unlike in the main pass.
                    ent.Layer = la
                    Exit For
                Next
                _BlockTableRecIter_.Step(True, True)
            Loop
            _BlockTableIter_.Step(True, True)
        Loop
    End Sub

    ''' <summary>
    ''' 获取名前缀
    ''' </summary>
    ''' <param name="dataPre"></param>
    ''' <param name="arcPre"></param>
    ''' <param name="struc"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetThePreName(ByVal dataPre As SettingClass, ByRef arcPre As String, ByRef struc As String)

        ' Assumes _PreClass holds at least two entries. Whichever of the first two has Major 建筑
        ' gives the architectural prefix, and the other gives the structural prefix.
        Dim listPre = dataPre._PreClass
        If listPre(0).Major = "建筑" Then
            arcPre = listPre(0).Prefix
            struc = listPre(1).Prefix
        Else
            struc = listPre(0).Prefix
            arcPre = listPre(1).Prefix
        End If
    End Sub

    ''' <summary>
    ''' 获取ID对名称 
    ''' 获取族查找族的类型Dic
    ''' </summary>
    ''' <param name="listEle"></param>
    ''' <param name="classNameDic"></param>
    ''' <param name="familyNameDic"></param>
    ''' <param name="familySymbolNameDic"></param>
    ''' <remarks></remarks>
    Private Sub GetEleDic(ByVal listEle As List(Of Element), ByVal listfamilyuEle As List(Of Element), ByRef classNameDic As Dictionary(Of Integer, String), ByRef familyNameDic As Dictionary(Of Integer, String), ByRef familySymbolNameDic As Dictionary(Of Integer, String), litss As Dictionary(Of Integer, String), ByRef familyN As List(Of String))
        ' Fills the per-id maps used when classifying exported entities. Every id is added with
        ' Add, so each element id must appear once in the input lists.
        For i As Integer = 0 To listEle.Count - 1
            Dim name As String = listEle(i).Name
            Dim ele As Element = listEle(i)
            ' Every element in listEle is cast to ElementType, which holds because the caller
            ' collects OfClass(ElementType).
            Dim fanmilyTName As String = CType(ele, ElementType).FamilyName
            If Not familyN.Contains(fanmilyTName) Then
                familyN.Add(CType(ele, ElementType).FamilyName)
            End If
            ' Takes the first parameter named 类别, so each element type must have one, or the index
            ' throws.
            Dim categoryy As String = ele.GetParameters("类别")(0).AsValueString

            ' Reads the 构件类型 property through the shared library. An empty result leaves the type
            ' out of the class map but still adds its names.
            Dim className As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(listEle(i), "构件类型", doc)
            If className = "" Then
            Else
                If classNameDic.ContainsKey(listEle(i).Id.IntegerValue) Then Continue For
                classNameDic.Add(listEle(i).Id.IntegerValue, className)
            End If
            ' Type id to type name, and type id to category name. GetTwoName and SetDefLayer read
            ' these maps.
            familySymbolNameDic.Add(listEle(i).Id.IntegerValue, name)
            litss.Add(listEle(i).Id.IntegerValue, categoryy)
        Next

        ' Family id to family name, passed on to SetDefLayer.
        For j As Integer = 0 To listfamilyuEle.Count - 1
            Dim fnam As String = listfamilyuEle(j).Name
            familyNameDic.Add(listfamilyuEle(j).Id.IntegerValue, fnam)

        Next

    End Sub

    ''' <summary>
    ''' 得到Dwg导出options
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetDwgSteeing(ByVal doc As Document, ByVal setT As String, ByRef op As DWGExportOptions, dataPre As SettingClass)
        ' Replaces op with a new options object. The target CAD version comes from the setting
        ' string, and the export merges views, includes areas, keeps reference planes and
        ' unreferenced view tags, hides scope boxes and uses millimetre units.
        Dim settingstr = RevitVersionClass.GetCADVersion(setT)
        ' Built with an object initializer and assigned ByRef, so the caller's variable now holds
        ' this object.
        op = New DWGExportOptions With {
           .FileVersion = RevitVersionClass.GetCADVersion(setT),
            .MergedViews = True,
            .ExportingAreas = True,
              .HideReferencePlane = False,
        .HideUnreferenceViewTags = False,
        .TargetUnit = ExportUnit.Millimeter,
        .HideScopeBox = True
        }
        ' The colour mode depends on the running Revit version string: TrueColor for 2016 and
        ' 2017, TrueColorPerView for all others.
        Select Case doc.Application.VersionNumber
            Case "2016", "2017"
                op.Colors = ExportColorMode.TrueColor
            Case Else
                op.Colors = ExportColorMode.TrueColorPerView
        End Select

    End Sub
End Class
