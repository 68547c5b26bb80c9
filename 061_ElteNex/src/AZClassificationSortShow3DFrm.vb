' Lets the user review element types from the active Revit document, sorted into specialties and
' classification types, reassign them, and write the result back as parameters. InitFrm must run
' first: it creates the journalable external event and the preview helper, then InitData loads
' elements through MateClassification into a list of shared ElemInfo objects. The tree of
' specialties and classification items works with the assigned or unassigned radio buttons and an
' optional name search; CptTypeAllotShow combines them to pick the grid rows. Grid edits and
' UpdataTypeName change those ElemInfo objects in place. OK and Apply only raise the external
' event, and SaveCptTypeRevit pushes the values onto element parameters.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RaldaZa.Az3D.Base

''' <summary>
''' 构件排序的窗口
''' </summary>
''' <remarks></remarks>
Public Class AZClassificationSortShow3DFrm

    ''' <summary>
    ''' Event handler. Its ClassFrm points back at this form, and its IsCloseFrm flag is set before
    ''' every Raise.
    ''' </summary>
    Private exeEvenClassOfChange As ExecuteEventClassificationOfChange
    ''' <summary>
    ''' Created once in InitFrm and disposed in FormClosing. Raise only queues the handler; it does
    ''' not run it inline.
    ''' </summary>
    Private mExEvent As ExternalEvent
    Private mDoc As Document
    Private uiApp As UIApplication

    ''' <summary>
    ''' Preview helper bound to mDoc. Its view is deleted on closing if the document is still valid.
    ''' </summary>
    Dim mPreFamily As PreviewFamilyClass
    ''' <summary>
    ''' The value list for each key holds the elements whose parameters are cleared or written along
    ''' with the keyed element. Double-click selects that list in Revit, and its first item is
    ''' previewed.
    ''' </summary>
    Private listAllElement As Dictionary(Of ElementId, List(Of Element))     ' 所有构件列表 CptId, Element
    ''' <summary>
    ''' Only ids that are not -1 and are also keys of listAllElement become grid rows in
    ''' DifferentiateCptGrupOrType.
    ''' </summary>
    Private listElementTypeId As List(Of ElementId) = New List(Of ElementId)
    ''' <summary>
    ''' The ElemInfo objects here are the same instances bound to the grid, so cell edits change
    ''' this list directly.
    ''' </summary>
    Private mSortedCptsList As List(Of ElemInfo) = New List(Of ElemInfo)    ' 排序后的构件列表
    ''' <summary>
    ''' Either the very same list instance as mSortedCptsList, or a filtered list of its objects
    ''' after a name search.
    ''' </summary>
    Private mSearchCptList As List(Of ElemInfo) = New List(Of ElemInfo)     ' 查找出的构件列表
    Private mMateClass As MateClassification

    ''' <summary>
    ''' Filled once per specialty name and never updated, so a reload keeps the first OrderId seen.
    ''' The grid's custom sort uses these numbers.
    ''' </summary>
    Dim mDicSortCptGroup As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer) ' 构件专业排序 Integer 为专业对应的顺序号
    ''' <summary>
    ''' Last selected tree node, used as a fallback when the tree reports no selection.
    ''' </summary>
    Private CurrTreeNode As TreeNode
    ''' <summary>
    ''' One dropdown editor shared by every TypeName cell. Its items are rebuilt each time the
    ''' focused row changes.
    ''' </summary>
    Private cmbSLType As New DevExpress.XtraEditors.Repository.RepositoryItemComboBox

    ''' <summary>
    ''' 目录列表的选择。
    ''' </summary>
    Private Sub tvwClass_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwClass.AfterSelect
        ' Highlight the new selection; BeforeSelect resets the previous node to white.
        Me.tvwClass.SelectedNode.BackColor = System.Drawing.Color.LightSkyBlue
        Dim isFinish As Boolean = False
        ' Checked means show the rows already assigned; unchecked means show the 未分类 rows.
        If radSorted.Checked = True Then
            isFinish = True
        End If
        CurrTreeNode = Me.tvwClass.SelectedNode
        Me.CptTypeAllotShow(CurrTreeNode, isFinish)
    End Sub

    ''' <summary>
    ''' isFirsh False is used after the rules dialog. It reuses the stored document and event and
    ''' ignores ruiApp, reloading only the data.
    ''' </summary>
    Public Sub InitFrm(ruiApp As UIApplication, Optional isFirsh As Boolean = True)
        If isFirsh Then
            exeEvenClassOfChange = New ExecuteEventClassificationOfChange()
            ' The handler gets the form reference right after creation, so it can reach the form
            ' before any Raise.
            mExEvent = ExternalEvent.CreateJournalable(exeEvenClassOfChange)
            exeEvenClassOfChange.ClassFrm = Me

            mDoc = ruiApp.ActiveUIDocument.Document
            uiApp = ruiApp
            mPreFamily = New PreviewFamilyClass(mDoc)
        End If
        ' Runs on every call, so a reload rebuilds the element lists from the current document.
        InitData(mDoc)
    End Sub

    Private Sub InitData(doc As Document)
        ' Cleared before refilling; mSearchCptList is reassigned to this list at the end of the
        ' rebuild.
        mSortedCptsList.Clear()
        ' A new matcher with the current match keys, so changed classification rules take effect
        ' on reload.
        mMateClass = New MateClassification(doc, AZCommInit.CommInit.AzXmlConfig3D.CptTypeMatchKeyList)
        Dim strCptGroup As String = ""
        listAllElement = mMateClass.GetAllElement
        listElementTypeId = mMateClass.GetAZAllElementTypeId(listAllElement.Keys.ToList())

        ' Walk the specialties in OrderId order; a name already present keeps its first number.
        For Each speclItem As SpecialtyItem In AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList.OrderBy(Function(x) x.OrderId)
            If Not mDicSortCptGroup.ContainsKey(speclItem.Name) Then
                mDicSortCptGroup.Add(speclItem.Name, speclItem.OrderId)
            End If
        Next
        DifferentiateCptGrupOrType(doc)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim m_dataSet As System.Data.DataSet = Nothing
        ' 1.加载目录树
        For Each spec As SpecialtyItem In AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList
            ' Builds the tree: node 0 is the root, level 1 holds specialties, and level 2 holds
            ' their classification items. CptTypeAllotShow filters by these levels.
            Dim ndClass As New TreeNode(spec.Name)
            tvwClass.Nodes(0).Nodes.Add(ndClass)
            For Each classNode As ClassificationItem In spec.ClassificationItemList
                ndClass.Nodes.Add(classNode.Name)
            Next
        Next
        ' Start on the root. At level 0 CptTypeAllotShow applies no specialty or type filter.
        Me.tvwClass.SelectedNode = tvwClass.Nodes(0)   '点击默认选中。
        CurrTreeNode = Me.tvwClass.SelectedNode
        Me.tvwClass.SelectedNode.Expand()
        ' DodgerBlue marks the initial selection; later selections use LightSkyBlue.
        Me.tvwClass.SelectedNode.BackColor = System.Drawing.Color.DodgerBlue   '标注已选中节点。
    End Sub

    Private Sub tvwClass_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwClass.BeforeSelect
        ' No node has been selected yet, so there is no previous highlight to clear.
        If tvwClass.SelectedNode Is Nothing Then Exit Sub
        Me.tvwClass.SelectedNode.BackColor = System.Drawing.Color.White
    End Sub

    Private Sub radSorted_CheckedChanged(sender As Object, e As EventArgs) Handles radSorted.CheckedChanged
        If tvwClass.SelectedNode Is Nothing Then Exit Sub
        Dim isFinish As Boolean = False
        If radSorted.Checked = True Then
            isFinish = True
        End If
        If tvwClass.SelectedNode Is Nothing Then
            CptTypeAllotShow(CurrTreeNode, isFinish)
            Exit Sub
        End If
        ' Refilter the current node in the newly chosen mode.
        CptTypeAllotShow(tvwClass.SelectedNode, isFinish)
    End Sub

    ''' <summary>点击编辑专业属性。</summary>
    Private Sub btnEditClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditClass.Click
        Dim frm As New ClassUpdateFrm()
        ' Owned modal dialog. The chosen specialty and type come back through UpdataTypeName.
        frm.Owner = Me
        frm.ShowDialog()
    End Sub

    ''' <summary>获取构件分类窗口传过来的数据。
    '''</summary>
    Public Sub UpdataTypeName(specName As String, typeName As String)
        ' Row handles of the selected grid rows; these are changed in place before refiltering.
        Dim indexArray() = Me.GridView1.GetSelectedRows
        If indexArray.Count > 0 Then
            Dim dicType = (From s In AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList Where s.Name = specName).FirstOrDefault
            ' Looks up the chosen type inside the chosen specialty to find its group name.
            Dim cptItem = (From s In dicType.ClassificationItemList Where s.Name = typeName).FirstOrDefault

            For Each r As Integer In indexArray
                Dim cpt As ElemInfo = GridView1.GetRow(r)
                If cpt IsNot Nothing Then
                    If cptItem IsNot Nothing Then
                        ' GroupName changes only when the type exists under that specialty;
                        ' TypeName and SpecialityName are always overwritten.
                        cpt.GroupName = cptItem.GroupName
                    End If

                    cpt.TypeName = typeName
                    cpt.SpecialityName = specName
                End If
                GridView1.RefreshRow(r)
            Next
        End If

        ' Refilter so edited rows that no longer match the node or mode drop out of the grid. The
        ' handler does not use its arguments, so Nothing is fine here.
        tvwClass_AfterSelect(Nothing, Nothing)

        If indexArray.Count = 0 Then Exit Sub
        ' Moves focus to the row just above the first edited one. For example, if handles 3 and 5
        ' were edited, focus goes to handle 2.
        Dim lastIndex As Integer = indexArray.Min
        If Me.GridView1.RowCount > 0 Then
            lastIndex -= 1
            If GridView1.RowCount > lastIndex Then
                Me.GridView1.FocusedRowHandle = lastIndex
                GridView1.SelectRow(lastIndex)
            End If
        End If
    End Sub


    ''' <summary>构件的分类规则。</summary>
    Private Sub btnSortRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortRule.Click
        Dim frm As ClassificationRulesFrm = New ClassificationRulesFrm
        frm.ShowDialog()
        ' After the rules dialog closes, reload the data without recreating the event or preview,
        ' then refilter the grid.
        Me.InitFrm(uiApp, False)
        Me.tvwClass_AfterSelect(sender, Nothing)
    End Sub

    ''' <summary>
    ''' 根据构件类型ID生成构件信息列表
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Private Sub DifferentiateCptGrupOrType(doc As Document)
        Dim OrderId As Integer = 0
        For Each cptGroup As ElementId In listElementTypeId
            ' -1 is Revit's invalid element id; such entries get no row.
            If cptGroup.IntegerValue = -1 Then
                Continue For
            End If

            If Not listAllElement.ContainsKey(cptGroup) Then Continue For
            ' Each remaining id becomes one ElemInfo row built by the matcher.
            Dim elemInfo As ElemInfo = mMateClass.GetElemInfoById(cptGroup)
            mSortedCptsList.Add(elemInfo)
        Next
        ' Assigns the same instance, not a copy, so search and restore both start from the full
        ' list.
        mSearchCptList = mSortedCptsList
    End Sub


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The handler reads this flag to know whether to close the form after writing.
        exeEvenClassOfChange.IsCloseFrm = True      '表示完成之后。
        mExEvent.Raise()
    End Sub

    Private Sub btnUse_Click(sender As Object, e As EventArgs) Handles btnUse.Click
        ' Apply path: the same event is raised, but the form stays open.
        exeEvenClassOfChange.IsCloseFrm = False '表示过程保存。
        mExEvent.Raise()
    End Sub

    ''' <summary>
    ''' 将专业类型写入Revit
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SaveCptTypeRevit()
        Dim dicData = AZCommInit.CommInit.AzXmlConfig3D
        Dim cptList As List(Of Element)
        Dim addParamType As ParamType
        Dim errStr As String = ""
        ' Walks the full list, not only the visible rows, so edits hidden by the current filter
        ' are written too.
        For Each cpt As ElemInfo In Me.mSortedCptsList ''mSortedCptsList 经过修改
            Dim elem As Element = mDoc.GetElement(cpt.ElemId)
            If elem Is Nothing Then Continue For
            ' The "Type Name" value currently stored in Revit, compared below with the row's
            ' TypeName.
            Dim ElemTypeProperty As String = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(elem, "Type Name")
            '新增查询缓存中的构件'类型'属性, 若此构件被分类至未分类 则中此'类型'属性进行清除
            If cpt.TypeName = "未分类" Then
                '清除构件实体的属性
                AZCommInit.CommInit.PropertyOperate.ClearProperty(elem)
                '清除族类型的属性
                If Me.listAllElement.ContainsKey(cpt.ElemId) Then
                    ' The elements listed under the same id lose their parameters as well.
                    cptList = listAllElement(cpt.ElemId)
                    For Each elemType As Element In cptList
                        AZCommInit.CommInit.PropertyOperate.ClearProperty(elemType)
                    Next
                End If
                ' An empty AlreadyClass marks the row as not written to any type.
                cpt.AlreadyClass = ""
            Else '分类缓存中的构件'类型'不为"未分类" 且 此构件未被分类至未分类
                cpt.AlreadyClass = cpt.TypeName
                ' The type changed: clear the old parameters, then apply the parameter template
                ' for the new type.
                If cpt.TypeName <> ElemTypeProperty Then '若缓存中的类型和revit中原有的类型不一致
                    '清除构件实体的属性
                    AZCommInit.CommInit.PropertyOperate.ClearProperty(elem)
                    '清除族类型的属性
                    If Me.listAllElement.ContainsKey(cpt.ElemId) Then
                        cptList = listAllElement(cpt.ElemId)
                        For Each elemType As Element In cptList
                            AZCommInit.CommInit.PropertyOperate.ClearProperty(elemType)
                        Next
                    End If
                    ' Template looked up by type name. A missing one adds a line to errStr, which
                    ' is shown once after the loop.
                    addParamType = dicData.CptTypeModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = cpt.TypeName)
                    If addParamType Is Nothing Then '族类型库中没有此类型
                        errStr = errStr + String.Format("族类型库中’{0}’此类型不存在{1}", cpt.TypeName, vbCr)
                    Else
                        For Each gg In addParamType.ParamPropertyList
                            If gg.Name = "专业" Then
                                ' This sets 专业 on the shared config template in place, so the
                                ' template keeps the specialty written last.
                                gg.Value = cpt.SpecialityName
                                Exit For
                            End If
                        Next
                        '添加专业属性() 
                        Call AZCommInit.CommInit.PropertyOperate.AgainAddProperty(elem, addParamType)
                        If Me.listAllElement.ContainsKey(cpt.ElemId) Then
                            cptList = listAllElement(cpt.ElemId)
                            For Each elemType As Element In cptList
                                Call AZCommInit.CommInit.PropertyOperate.AgainAddProperty(elemType, addParamType)
                            Next
                        End If
                    End If
                Else      '若缓存中的类型和revit中原有的类型一致
                    ' The type is unchanged, so only the 专业 value is brought in line.
                    cptList = listAllElement(cpt.ElemId)
                    Dim cptGroup As String = String.Empty
                    Dim cptTypeMark As String = String.Empty
                    Call AZCommInit.CommInit.PropertyOperate.SetPropertyValue(elem, "专业", cpt.SpecialityName)
                    For Each elemType As Element In cptList
                        cptGroup = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(elemType, "Type Name")
                        cptTypeMark = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(elemType, "专业")
                        ' An element with no Type Name gets the type property added before 专业 is
                        ' set. One that has it is touched only when its 专业 differs.
                        If String.IsNullOrEmpty(cptGroup) Then
                            Call AZCommInit.CommInit.PropertyOperate.AddProperty(elemType, cpt.TypeName)
                            Call AZCommInit.CommInit.PropertyOperate.SetPropertyValue(elemType, "专业", cpt.SpecialityName)
                        Else
                            If cptTypeMark <> cpt.SpecialityName Then
                                If Not String.IsNullOrWhiteSpace(cptGroup) Then
                                    Call AZCommInit.CommInit.PropertyOperate.SetPropertyValue(elemType, "专业", cpt.SpecialityName)
                                End If

                            End If
                        End If
                    Next
                End If
            End If

        Next

        ' Refresh so the grid shows the new AlreadyClass values.
        Me.GridView1.RefreshData()
        If errStr <> "" Then
            MessageBox.Show(errStr)
        End If
    End Sub

    ''' <summary>
    ''' 将已分配和未分配的类型分开。
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="isAllot"></param>
    ''' <remarks></remarks>
    Private Sub CptTypeAllotShow(node As TreeNode, isAllot As Boolean)
        If node Is Nothing Then Exit Sub

        Dim cptsList As List(Of ElemInfo) = New List(Of ElemInfo)

        ' Rows with an empty specialty but a real type appear in neither mode.
        For Each cpt As ElemInfo In mSearchCptList
            If isAllot Then         '表示已分配到某个位置。
                If (cpt.SpecialityName <> String.Empty AndAlso cpt.TypeName <> "未分类") Then
                    cptsList.Add(cpt)
                End If
            Else
                If cpt.TypeName = "未分类" Then '若构件的类型为 未分类 ，则放入未分配集合。
                    cptsList.Add(cpt)
                End If
            End If
        Next

        ' Level 1 keeps one specialty. Level 2 keeps rows whose type equals the node text and
        ' whose specialty equals the parent text, so a type name reused under two specialties is
        ' not mixed.
        If node.Level = 1 Then
            cptsList = cptsList.Where(Function(u) u.SpecialityName = node.Text).ToList
        ElseIf node.Level = 2 Then
            cptsList = cptsList.Where(Function(u) u.TypeName = node.Text AndAlso u.SpecialityName = node.Parent.Text).ToList
        End If

        ' Each call binds a new list, but the rows are still the shared ElemInfo objects.
        Me.gcCpt.DataSource = cptsList
        Me.GridView1.OptionsBehavior.AutoExpandAllGroups = True
    End Sub

    Private Sub GridView1_CustomColumnSort(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles GridView1.CustomColumnSort
        If e.Value1 IsNot Nothing AndAlso e.Value2 IsNot Nothing Then
            ' Only when both values are known specialty names is OrderId order used. For example,
            ' OrderIds 1 and 3 compare as negative, so the first value sorts earlier; any other
            ' pair falls back to the grid's default sort.
            If mDicSortCptGroup.ContainsKey(e.Value1.ToString) AndAlso mDicSortCptGroup.ContainsKey(e.Value2.ToString) Then
                e.Result = mDicSortCptGroup(e.Value1.ToString).CompareTo(mDicSortCptGroup(e.Value2.ToString))
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub GridView1_CustomRowCellEdit(sender As Object, e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridView1.CustomRowCellEdit
        If e.Column.FieldName = "TypeName" Then
            ' Text entry is disabled, so only the listed types can be picked.
            cmbSLType.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            e.RepositoryItem = Me.cmbSLType
        End If
    End Sub

    ''' <summary>
    ''' 构件得到焦点时, 展示构件预览.
    ''' </summary>
    Private Sub GridView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        ' Negative handles are not data rows, so nothing is shown for them.
        If e.FocusedRowHandle <= -1 Then Exit Sub
        Dim strGruopName As Object
        ' 刷新专业选择下拉项。
        Me.cmbSLType.Items.Clear()
        ' 未分类 is always offered first, followed by the types of the focused row's specialty.
        Me.cmbSLType.Items.Add("未分类")

        strGruopName = Me.GridView1.GetFocusedRowCellValue("SpecialityName")
        If strGruopName Is Nothing Then Exit Sub

        Dim dicType = (From s In AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList Where s.Name = strGruopName.ToString).FirstOrDefault  '分类的目录, 这个目录名称就是专业。

        If dicType IsNot Nothing Then
            ' An unknown specialty leaves only 未分类 in the list.
            Me.cmbSLType.Items.AddRange(dicType.ClassificationItemList.Select(Function(x) x.Name).ToList)
        End If
        Dim eid As ElementId = Me.GridView1.GetFocusedRowCellValue("ElemId")
        ' The focused row's id keys the element list; its first element is previewed when 3D
        ' display is on.
        Dim elemList As List(Of Element) = Me.listAllElement(eid) '所有构件列表 CptId, Element
        If elemList.Count > 0 AndAlso Me.chkShow3D.Checked = True Then
            Try
                Me.ElementHost1.Child = Me.mPreFamily.PreviewElemShow(elemList(0))
            Catch ex As Exception
                ' Preview failures are reported but do not stop row navigation.
                MessageBox.Show(ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' 展开构件组
    ''' </summary>
    Private Sub btnExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpand.Click
        Me.GridView1.ExpandAllGroups()
    End Sub

    ''' <summary>
    ''' 折叠构件组
    ''' </summary>
    Private Sub btnUnExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnExpand.Click
        Me.GridView1.CollapseAllGroups()

    End Sub

    ''' <summary>
    ''' 展开树
    ''' </summary>
    Private Sub btnTreeExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTreeExpand.Click
        Me.tvwClass.ExpandAll()
    End Sub

    ''' <summary>
    ''' 折叠树
    ''' </summary>
    Private Sub btnTreeUnExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTreeUnExpand.Click
        Me.tvwClass.CollapseAll()
        Me.tvwClass.Nodes(0).Expand()
        Me.tvwClass.SelectedNode = tvwClass.Nodes(0)
    End Sub

    ''' <summary>
    ''' 展示构件预览界面
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub chkShow3D_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShow3D.CheckedChanged
        ' Hides the preview pane when unchecked. Checking it shows an empty preview until a row
        ' gets focus.
        Me.SplitContainer2.Panel2Collapsed = Not Me.chkShow3D.Checked
        If Me.chkShow3D.Checked = True Then
            Me.ElementHost1.Child = Me.mPreFamily.PreviewElemShow(Nothing)
            Me.ElementHost1.Child = Me.mPreFamily.PreviewElemShow(Nothing)
        End If
    End Sub

    Private Sub AZClassificationSortShow3DFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The preview control and the helper's view are released only while the document is still
        ' valid; the external event is disposed in every case.
        If mDoc.IsValidObject Then
            Dim pv As Autodesk.Revit.UI.PreviewControl = TryCast(Me.ElementHost1.Child, Autodesk.Revit.UI.PreviewControl)
            If pv IsNot Nothing Then
                pv.Dispose()
            End If
            Me.mPreFamily.DeleteView()
            Me.mPreFamily = Nothing
        End If
        mExEvent.Dispose()
    End Sub

    Private Sub btnSkills_Click(sender As Object, e As EventArgs) Handles btnSkills.Click
        Dim fsSkills As New SkillsFrm
        ' Opens the tips window only if it is not already open.
        If Not PeltaTia.CommonClass.IsFromOpen(fsSkills) Then
            fsSkills.TopMost = True
            fsSkills.Show(New PeltaTia.WindowsHandler)
        End If
    End Sub

    Private Sub btn_Search_Click(sender As Object, e As EventArgs) Handles btn_Search.Click
        If Not String.IsNullOrEmpty(Me.txtSearch.Text.Trim) Then
            ' A case-sensitive substring match on ElemName using the trimmed text. Empty text
            ' leaves the current filter unchanged.
            mSearchCptList = (From p As ElemInfo In mSortedCptsList Where p.ElemName.Contains(Me.txtSearch.Text.Trim)).ToList
            Dim isFinish As Boolean = False
            If radSorted.Checked = True Then
                isFinish = True
            End If
            If tvwClass.SelectedNode Is Nothing Then
                CptTypeAllotShow(CurrTreeNode, isFinish)
                Exit Sub
            End If
            CptTypeAllotShow(tvwClass.SelectedNode, isFinish)
        End If
    End Sub

    Private Sub btn_Restore_Click(sender As Object, e As EventArgs) Handles btn_Restore.Click
        ' Back to the full list instance, then refilter with the current node and mode.
        mSearchCptList = mSortedCptsList

        Dim isFinish As Boolean = False
        If radSorted.Checked = True Then
            isFinish = True
        End If
        If tvwClass.SelectedNode Is Nothing Then
            CptTypeAllotShow(CurrTreeNode, isFinish)
            Exit Sub
        End If
        CptTypeAllotShow(tvwClass.SelectedNode, isFinish)
    End Sub

    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        If Me.GridView1.FocusedRowHandle < 0 Then Exit Sub
        Dim eventAgr As MouseEventArgs = DirectCast(e, MouseEventArgs)
        If eventAgr Is Nothing Then Exit Sub
        Dim hitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = Me.GridView1.CalcHitInfo(New System.Drawing.Point(eventAgr.X, eventAgr.Y))
        ' Only a double-click on an ElemName cell selects that type's elements in Revit; selection
        ' errors are ignored.
        If hitInfo.InRowCell AndAlso hitInfo.Column.FieldName = "ElemName" Then '构件类型.
            Dim elemInfo As ElemInfo = Me.GridView1.GetFocusedRow()
            If Me.listAllElement.ContainsKey(elemInfo.ElemId) Then
                Try
                    Dim cptList As List(Of Element) = Me.listAllElement(elemInfo.ElemId)
                    PeltaTia.RevitCommonClass.SetSelectElements(uiApp, cptList)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Private Sub txtSearch_KeyUp(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyUp
        ' Enter runs the same search as the button.
        If e.KeyCode = Keys.Enter Then
            btn_Search_Click(sender, e)
        End If
    End Sub

    Private Sub cmbRevitLinkModel_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub
End Class
