' Reviews and changes the classification of Revit elements in the host document and its linked
' documents. ListRevitLinkDoc must be assigned before InitFrm, which loads one ElemInfo row per
' type id from each document into mSortedCptsList. It also builds per-document dictionaries that
' map each ElemId key to its grouped element ids. The specialty/classification tree built on load,
' the classified/unclassified radio buttons and the search box together decide which rows
' CptTypeAllotShow puts into the grid. Grid edits change only the in-memory rows. OK and Apply
' raise an external Revit event, and SaveCptTypeRevit, which takes one document per call, writes
' the rows' classifications back onto element properties.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports DevExpress.XtraEditors.Repository
Imports Autodesk.Revit
Imports System.IO


Public Class AZClassificationSortShow3DFrm_GALROLIN

    ''' <summary>
    ''' Handler object for the external event; InitFrm links it back to this form through ClassFrm,
    ''' and the OK and Apply buttons set its IsCloseFrm flag just before raising mExEvent.
    ''' </summary>
    Dim exeEvenClassOfChange As ExecuteEventClassificationOfChange_GALROLIN
    ''' <summary>
    ''' Journalable external event created once in InitFrm and disposed in FormClosing; the OK and
    ''' Apply buttons only raise it and never write to the model themselves.
    ''' </summary>
    Dim mExEvent As ExternalEvent
    ''' <summary>
    ''' Active document of the UI application, cached on the first InitFrm; the 3D preview fetches
    ''' its element from this document, not from linked ones.
    ''' </summary>
    Private mDoc As Document
    Private uiApp As UIApplication

    ''' <summary>
    ''' Preview helper bound to mDoc; FormClosing deletes its view and sets it to Nothing, so it
    ''' must not be used after the form closes.
    ''' </summary>
    Private mPreFamily As PreviewFamilyClass

    '<文档名称,<元素类型Id,所有相同族类型的元素集合Id>>
    Private DicAllElementId As New Dictionary(Of String, Dictionary(Of ElementId, List(Of ElementId)))
    'Key：文档名称
    Private DicDocNameElementTypeId As New Dictionary(Of String, List(Of ElementId))

    ''' <summary>
    ''' Every row from every loaded document, in load order; search always filters from this list,
    ''' so successive searches do not narrow one another.
    ''' </summary>
    Private mSortedCptsList As New List(Of ElemInfo)  '全部构件集合（排序后）
    ''' <summary>
    ''' Grid source. InitData and Restore make it the very same list object as mSortedCptsList,
    ''' while Search replaces it with a filtered copy.
    ''' </summary>
    Private mSearchCptList As New List(Of ElemInfo)

    ''' <summary>
    ''' Specialty name to its configured OrderId, read by the grid's custom column sort.
    ''' </summary>
    Private mDicSortCptGroup As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Recreated for each document inside InitData, so after loading it refers to the last document
    ''' in ListRevitLinkDoc.
    ''' </summary>
    Private mMateClass As MateClassification
    ''' <summary>
    ''' Last node selected in the tree, used by handlers that find no current selection.
    ''' </summary>
    Private CurrTreeNode As TreeNode '当前树型节点

    ''' <summary>
    ''' Shared combo editor for the "_DesignAttr" column; its items are rebuilt on every focused row
    ''' change to match that row's specialty.
    ''' </summary>
    Private cmbSLType As New RepositoryItemComboBox

    ''' <summary>
    ''' Host and linked documents to load; rows are matched back to these entries by PathName in
    ''' several lookups.
    ''' </summary>
    Property ListRevitLinkDoc As List(Of RevitLinkDocument)


    ''' <summary>
    '''节点选择
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tvwClass_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwClass.AfterSelect

        '设置节点背景颜色
        tvwClass.SelectedNode.BackColor = System.Drawing.Color.LightSkyBlue

        ' Only tvwClass.SelectedNode and the radio button are read, never sender or e, which is
        ' why other methods call this handler with Nothing arguments to rebuild the grid.
        Dim issorted As Boolean = False
        If radSorted.Checked Then
            issorted = True
        End If
        ' Remembered as the fallback node for handlers that find no selected node.
        CurrTreeNode = tvwClass.SelectedNode
        CptTypeAllotShow(CurrTreeNode, issorted)

    End Sub
    ''' <summary>
    ''' With isFirsh True it creates the event, handler, document and preview objects; with False it
    ''' only reloads data, so the first call must pass True.
    ''' </summary>
    Public Sub InitFrm(ruiApp As UIApplication, Optional isFirsh As Boolean = True)
        If isFirsh Then
            exeEvenClassOfChange = New ExecuteEventClassificationOfChange_GALROLIN
            mExEvent = ExternalEvent.CreateJournalable(exeEvenClassOfChange)
            exeEvenClassOfChange.ClassFrm = Me
            mDoc = ruiApp.ActiveUIDocument.Document
            uiApp = ruiApp
            mPreFamily = New PreviewFamilyClass(mDoc)
        End If
        InitData()
    End Sub
    Private Sub InitData()

        ' Only the row list is cleared; the two per-document dictionaries keep the entries from
        ' the first load, because keys are added only when not already present.
        mSortedCptsList.Clear()
        Dim targetDoc As Document

        '循环构件链接文件
        For Each doclink As RevitLinkDocument In ListRevitLinkDoc
            targetDoc = doclink.Doc
            ' A new classifier per document; DifferentiateCptGrupOrType below reads mMateClass, so
            ' it must be called inside this loop, after this assignment.
            mMateClass = New MateClassification(targetDoc, AZCommInit.CommInit.AzXmlConfig3D.CptTypeMatchKeyList)
            Dim SpaceName As String = ""

            Dim DicEleAlType As Dictionary(Of ElementId, List(Of ElementId)) = mMateClass.GetAllElementId()
            ' Keyed by PathName, so two entries with the same path share one slot and the first
            ' one inserted wins.
            If Not DicAllElementId.ContainsKey(targetDoc.PathName) Then DicAllElementId.Add(targetDoc.PathName, DicEleAlType)
            Dim listTypeId As List(Of ElementId) = mMateClass.GetAZAllElementTypeId(DicEleAlType.Keys.ToList)
            If Not DicDocNameElementTypeId.ContainsKey(targetDoc.PathName) Then DicDocNameElementTypeId.Add(targetDoc.PathName, listTypeId)

            ' Must come after both dictionary inserts, because DifferentiateCptGrupOrType reads
            ' them by this document's path.
            mSortedCptsList.AddRange(DifferentiateCptGrupOrType(targetDoc))
        Next

        ' Shares the list rather than copying it, so the grid source starts as the full set of
        ' rows.
        mSearchCptList = mSortedCptsList

        ' Ordered by OrderId before the ContainsKey check, so when a specialty name repeats the
        ' lowest OrderId is kept; for example, OrderIds 4 and 1 for one name keep 1.
        For Each item In AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList.OrderBy(Function(x) x.OrderId)
            If Not mDicSortCptGroup.ContainsKey(item.Name) Then mDicSortCptGroup.Add(item.Name, item.OrderId)
        Next

    End Sub
    ''' <summary>
    '''加载窗体初化数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ds As DataSet = Nothing
        '读取XML数据
        For Each specList As RaldaZa.Az3D.Base.SpecialtyItem In AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList
            ' Level 1 nodes are specialties and level 2 nodes are their classifications under the
            ' root at index 0; CptTypeAllotShow filters on exactly these levels and node texts.
            Dim tNode As New TreeNode(specList.Name)

            tvwClass.Nodes.Item(0).Nodes.Add(tNode)
            For Each classList As RaldaZa.Az3D.Base.ClassificationItem In specList.ClassificationItemList
                tNode.Nodes.Add(classList.Name)
            Next

        Next

        ' Starts on the root, which shows rows of every specialty.
        tvwClass.SelectedNode = tvwClass.Nodes(0)
        CurrTreeNode = tvwClass.SelectedNode
        tvwClass.SelectedNode.Expand()
        tvwClass.SelectedNode.BackColor = System.Drawing.Color.DodgerBlue

    End Sub

    ''' <summary>
    '''节点失去焦点
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tvwClass_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwClass.BeforeSelect
        ' BeforeSelect resets the old node to white before AfterSelect colours the new one, so
        ' only the current node stays highlighted.
        If (tvwClass.SelectedNode Is Nothing) Then
            Return
        End If
        tvwClass.SelectedNode.BackColor = System.Drawing.Color.White
    End Sub

    ''' <summary>
    '''已分类/待分类单选按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub radSorted_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSorted.CheckedChanged

        If (tvwClass.SelectedNode Is Nothing) Then
            Return
        End If
        ' Toggling the radio switches the same node between classified and unclassified rows.
        Dim issorted As Boolean = False
        If radSorted.Checked Then issorted = True

        If tvwClass.SelectedNode Is Nothing Then
            CptTypeAllotShow(CurrTreeNode, issorted)
        Else
            CptTypeAllotShow(tvwClass.SelectedNode, issorted)
        End If
    End Sub

    ''' <summary>
    '''编辑分类
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnEditClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditClass.Click
        Dim classUpdateFrm As New ClassUpdateFrm

        classUpdateFrm.Owner = Me
        classUpdateFrm.ShowDialog()
    End Sub
    ''' <summary>
    ''' 更新选中节点行数据
    ''' </summary>
    ''' <param name="typeName"></param>
    ''' <remarks></remarks>
    Public Sub UpdataTypeName(specName As String, typeName As String)
        ' Applies specName and typeName to every selected row in memory only; nothing reaches the
        ' model until the save path runs.
        Dim selectRows As Integer() = GridView1.GetSelectedRows
        If selectRows.Count > 0 Then
            Dim specialty As RaldaZa.Az3D.Base.SpecialtyItem = AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList.FirstOrDefault(Function(x) x.Name = specName)
            ' GroupName changes only when typeName is a classification of that specialty; TypeName
            ' and SpecialityName are set regardless, so "待分类" can be assigned while GroupName
            ' keeps its old value.
            Dim classfication As RaldaZa.Az3D.Base.ClassificationItem = specialty.ClassificationItemList.FirstOrDefault(Function(x) x.Name = typeName)
            Dim modelType As ElemInfo
            For Each rowIndex As Integer In selectRows
                modelType = GridView1.GetRow(rowIndex)
                If modelType IsNot Nothing Then
                    If classfication IsNot Nothing Then
                        modelType.GroupName = classfication.GroupName
                    End If
                    modelType.TypeName = typeName
                    modelType.SpecialityName = specName
                End If
                GridView1.RefreshRow(rowIndex)
            Next
        End If
        ' Rebuilds the grid with the current filter, so rows just reclassified may drop out of it;
        ' for example, a row moved to "待分类" disappears while the classified view is on.
        tvwClass_AfterSelect(Nothing, Nothing)
        '选中下一行
        Dim indexRow As Integer
        If selectRows.Count = 0 Then Return
        ' Focuses the row above the first edited one: with rows 3 and 5 selected, row 2 is focused
        ' after the rebuild.
        indexRow = selectRows.Min
        If GridView1.RowCount > 0 Then
            indexRow = indexRow - 1
            If GridView1.RowCount > indexRow Then
                GridView1.FocusedRowHandle = indexRow
                GridView1.SelectRow(indexRow)
            End If
        End If
    End Sub

    ''' <summary>
    '''分类规则
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSortRule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSortRule.Click

        Dim xmlConfigEditFrm As New ClassificationRulesFrm

        xmlConfigEditFrm.ShowDialog()

        ' Reloads the rows without recreating the event or preview objects, then rebuilds the grid
        ' for the selected node.
        InitFrm(uiApp, False)
        '刷新表格
        tvwClass_AfterSelect(sender, Nothing)
    End Sub

    ''' <summary>
    '''区分构件专业或者类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Private Function DifferentiateCptGrupOrType(doc As Document) As List(Of ElemInfo)
        Dim index As Integer = 0

        ' Same lookup as GetRevitLineDoc; the matching entry decides whether rows receive a link
        ' type id.
        Dim revitLinkDoc As RevitLinkDocument = ListRevitLinkDoc.FirstOrDefault(Function(x) x.PathName = doc.PathName)

        ' Both dictionaries must already hold this path, which InitData ensures by inserting them
        ' before it calls this method.
        Dim ListAllElementTypeId As List(Of ElementId) = DicDocNameElementTypeId(doc.PathName)
        Dim DicElementIdAllByType = DicAllElementId(doc.PathName)
        Dim listElemInfoByType As New List(Of ElemInfo)
        For Each IdElemType As ElementId In ListAllElementTypeId
            ' Skips ids whose IntegerValue is -1, the Revit invalid element id, and ids that are
            ' not keys of this document's element dictionary.
            If Not IdElemType.IntegerValue = -1 AndAlso DicElementIdAllByType.ContainsKey(IdElemType) Then
                Dim elemInfo As ElemInfo = mMateClass.GetElemInfoById(IdElemType)
                ' Only rows from linked documents carry a LinkTypeId.
                If revitLinkDoc.IsLinkType Then elemInfo.LinkTypeId = revitLinkDoc.linkTypeId
                listElemInfoByType.Add(elemInfo)
            End If
        Next

        Return listElemInfoByType

    End Function

    ''' <summary>
    '''取消
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    '''保存
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK and Apply differ only in the IsCloseFrm value handed to the handler before Raise;
        ' Raise only queues the handler for Revit to run later.
        exeEvenClassOfChange.IsCloseFrm = True
        mExEvent.Raise()
    End Sub
    ''' <summary>
    '''保存
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnUse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUse.Click
        exeEvenClassOfChange.IsCloseFrm = False
        mExEvent.Raise()
    End Sub


    ''' <summary>
    ''' Writes each row of doc back to the model. Rows marked "待分类" have their properties cleared.
    ''' Rows whose type name differs from the element's "分类" value get the configured parameters
    ''' cleared and re-added. Matching rows only have their "专业" value synchronised. Any
    ''' classification names not found in the configuration are reported together in one message.
    ''' </summary>
    Friend Sub SaveCptTypeRevit(doc As Document)
        '设置分类
        AZCommInit.CommInit.PropertyOperate.ChangeDocument(doc)

        Dim xmlConfig As RaldaZa.Az3D.Base.AzXmlConfig3D = AZCommInit.CommInit.AzXmlConfig3D
        Dim ListAllType As List(Of ElementId)
        Dim paramType As RaldaZa.Az3D.Base.ParamType
        ' Collects one message per row whose classification name is not in the configuration,
        ' separated by Chr(13), and shown after the loop.
        Dim strMstr As String = ""
        Dim revit As Element
        '构件类型Id集合
        Dim ListElementTypeId = DicDocNameElementTypeId(doc.PathName)
        Dim dicElementAllByTypeId = DicAllElementId(doc.PathName)
        ' Only rows whose PathName matches doc; rows of other documents are left for their own
        ' calls.
        For Each cpt As ElemInfo In mSortedCptsList.Where(Function(x) x.PathName = doc.PathName)
            Dim revitCpt As Element = doc.GetElement(cpt.ElemId)
            ' Rows whose element no longer exists in doc are skipped without a message.
            If revitCpt Is Nothing Then Continue For
            ' The element's current "分类" value decides below whether parameters are rebuilt or
            ' only "专业" is synchronised.
            Dim propertyValue As String = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(revitCpt, "分类")

            '待分类
            If cpt.TypeName = "待分类" Then
                '清空构件实例分类属性
                AZCommInit.CommInit.PropertyOperate.ClearProperty(revitCpt)
                '清空构件类型分类属性
                If dicElementAllByTypeId.ContainsKey(cpt.ElemId) Then
                    ' The row's element and each element grouped under its ElemId are both
                    ' cleared, so no member of the group keeps an old classification.
                    ListAllType = dicElementAllByTypeId(cpt.ElemId)
                    For Each tmpTypeId As ElementId In ListAllType
                        revit = doc.GetElement(tmpTypeId)
                        AZCommInit.CommInit.PropertyOperate.ClearProperty(revit)
                    Next
                End If
                '清空中间变量
                cpt.AlreadyClass = ""
            Else
                ' Set before the checks and reset to empty when the name is not configured, so
                ' AlreadyClass shows only classifications that were actually written.
                cpt.AlreadyClass = cpt.TypeName
                '参数与元素实例分类参数值不一样时修改
                If cpt.TypeName <> propertyValue Then
                    '清空构件实例分类属性
                    AZCommInit.CommInit.PropertyOperate.ClearProperty(revitCpt)
                    '清空构件类型分类属性
                    If dicElementAllByTypeId.ContainsKey(cpt.ElemId) Then
                        ListAllType = dicElementAllByTypeId(cpt.ElemId)
                        For Each tmpTypeId As ElementId In ListAllType
                            revit = doc.GetElement(tmpTypeId)
                            AZCommInit.CommInit.PropertyOperate.ClearProperty(revit)
                        Next
                    End If
                    ' Names are matched against ParamTypeList by Name; a row moved to a name that
                    ' has been removed from the rules gets its properties cleared, nothing
                    ' re-added, and a message instead.
                    paramType = xmlConfig.CptTypeModel.ParamTypeList.FirstOrDefault(Function(x) x.Name = cpt.TypeName)
                    If paramType Is Nothing Then
                        strMstr += String.Format("{0}这个分类分类名称在配置文件中不存在，请移动到其它构件分类中。{1}", cpt.TypeName, Chr(13))
                        cpt.AlreadyClass = ""
                    Else
                        '修改了专业分类时同步
                        For Each pp As RaldaZa.Az3D.Base.ParamProperty In paramType.ParamPropertyList
                            ' Puts the row's specialty into the "专业" entry of the parameter set
                            ' before it is applied, so a specialty changed in the grid is written
                            ' along with the other parameters.
                            If pp.Name = "专业" Then
                                pp.Value = cpt.SpecialityName
                                Exit For
                            End If
                        Next
                        ' Applied first to the row's element and then to each element grouped
                        ' under its ElemId.
                        AZCommInit.CommInit.PropertyOperate.AgainAddProperty(revitCpt, paramType)

                        If dicElementAllByTypeId.ContainsKey(cpt.ElemId) Then
                            ListAllType = dicElementAllByTypeId(cpt.ElemId)
                            For Each tmpTypeId As ElementId In ListAllType
                                revit = doc.GetElement(tmpTypeId)
                                AZCommInit.CommInit.PropertyOperate.AgainAddProperty(revit, paramType)
                            Next
                        End If
                    End If
                Else
                    '构件实例分类和类型分类一致时
                    ListAllType = dicElementAllByTypeId(cpt.ElemId)
                    ' specialName receives each grouped element's "分类" value and revitClassType
                    ' its "专业" value.
                    Dim specialName As String = String.Empty
                    Dim revitClassType As String = String.Empty
                    '设置类型分类
                    AZCommInit.CommInit.PropertyOperate.SetPropertyValue(revitCpt, "专业", cpt.SpecialityName)
                    For Each itemId As ElementId In ListAllType
                        revit = doc.GetElement(itemId)
                        specialName = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(revit, "分类")
                        revitClassType = AZCommInit.CommInit.PropertyOperate.GetPropertyValue(revit, "专业")

                        ' A grouped element with no "分类" value gets the classification added and
                        ' its "专业" set; one that already has a value only has "专业" updated, and
                        ' only when it differs from the row's specialty.
                        If String.IsNullOrEmpty(specialName) Then
                            AZCommInit.CommInit.PropertyOperate.AddProperty(revit, cpt.TypeName)
                            AZCommInit.CommInit.PropertyOperate.SetPropertyValue(revit, "专业", cpt.SpecialityName)
                        Else
                            If revitClassType <> cpt.SpecialityName AndAlso Not String.IsNullOrWhiteSpace(specialName) Then
                                AZCommInit.CommInit.PropertyOperate.SetPropertyValue(revit, "专业", cpt.SpecialityName)

                            End If
                        End If

                    Next

                End If
            End If

        Next

        ' Refreshes the grid so the AlreadyClass values set above are shown.
        GridView1.RefreshData()
        If Not String.IsNullOrEmpty(strMstr) Then MessageBox.Show(strMstr)

    End Sub

    ''' <summary>
    ''' Builds the grid source from mSearchCptList, first by classified/unclassified state and then
    ''' by node level. A row with an empty SpecialityName and a type other than "待分类" matches
    ''' neither mode and never appears. The root (level 0) adds no further filter, level 1 keeps one
    ''' specialty, and level 2 keeps one classification within its parent specialty, so a
    ''' classification name shared by two specialties shows only the parent's rows.
    ''' </summary>
    Private Sub CptTypeAllotShow(node As TreeNode, isAllot As Boolean)
        If node Is Nothing Then Return
        Dim listShowCpt As New List(Of ElemInfo)

        For Each eleInfo As ElemInfo In mSearchCptList
            If (isAllot AndAlso Not eleInfo.SpecialityName = "") AndAlso Not eleInfo.TypeName = "待分类" Then
                listShowCpt.Add(eleInfo)
            ElseIf Not isAllot AndAlso eleInfo.TypeName = "待分类" Then
                listShowCpt.Add(eleInfo)
            End If
        Next


        If node.Level = 1 Then
            listShowCpt = listShowCpt.Where(Function(u) u.SpecialityName = node.Text).ToList
        ElseIf node.Level = 2 Then
            listShowCpt = listShowCpt.Where(Function(u) u.TypeName = node.Text AndAlso u.SpecialityName = node.Parent.Text).ToList
        End If

        ' A new list on each call, so edits change the shared ElemInfo objects while the grid's
        ' membership only changes when this method runs again.
        gcCpt.DataSource = listShowCpt

        GridView1.OptionsBehavior.AutoExpandAllGroups = True
    End Sub

    ''' <summary>
    ''' When both values are known specialty names they are ordered by configured OrderId; for
    ''' example, OrderIds 2 and 5 give -1, so the first sorts first. Otherwise, or when either value
    ''' is Nothing, Handled stays False and the grid's default comparison applies.
    ''' </summary>
    Private Sub GridView1_CustomColumnSort(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles GridView1.CustomColumnSort
        If e.Value1 Is Nothing OrElse e.Value2 Is Nothing Then Return
        If mDicSortCptGroup.ContainsKey(e.Value1.ToString) AndAlso mDicSortCptGroup.ContainsKey(e.Value2.ToString) Then
            Dim order1 As Integer = mDicSortCptGroup(e.Value1.ToString)
            Dim order2 As Integer = mDicSortCptGroup(e.Value2.ToString)
            e.Result = order1.CompareTo(order2)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    '''单元格激活
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub GridView1_CustomRowCellEdit(sender As Object, e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridView1.CustomRowCellEdit
        ' Only the "_DesignAttr" column gets the combo; text entry is disabled, so a value can
        ' only be picked from the items filled in FocusedRowChanged.
        If e.Column.FieldName = "_DesignAttr" Then
            cmbSLType.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            e.RepositoryItem = cmbSLType
        End If

    End Sub

    ''' <summary>
    ''' Runs for data rows only (handles above -1); it refills the classification choices and, when
    ''' the 3D box is checked, previews the first element grouped under the row's ElemId.
    ''' </summary>
    Private Sub GridView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        If e.FocusedRowHandle > -1 Then
            '结果列表中重新选择行
            cmbSLType.Items.Clear()
            '添加默认隔离选项
            cmbSLType.Items.Add("待分类")
            Dim specName = GridView1.GetFocusedRowCellValue("SpecialityName")
            ' Returning here also skips the preview.
            If specName Is Nothing Then Return
            Dim specialty As RaldaZa.Az3D.Base.SpecialtyItem = AZCommInit.CommInit.AzXmlConfig3D.SpecialtysByCptTypeList.FirstOrDefault(Function(x) x.Name = specName.ToString())
            '分类绑定
            If specialty IsNot Nothing Then
                cmbSLType.Items.AddRange(specialty.ClassificationItemList.Select(Function(x) x.Name).ToList)
            End If

            '三维预览系数选中类型
            Dim eleTypeId As ElementId = GridView1.GetFocusedRowCellValue("ElemId")

            Dim pathName As String = GridView1.GetFocusedRowCellValue("PathName").ToString()

            ' The row's PathName and ElemId pick the element group from the per-document
            ' dictionary loaded in InitData.
            Dim dicEleID As Dictionary(Of ElementId, List(Of ElementId)) = DicAllElementId(pathName)
            Dim listEleId As List(Of ElementId) = dicEleID(eleTypeId)
            ' Nothing is previewed for an empty group or when the preview box is unchecked.
            If listEleId.Count > 0 AndAlso chkShow3D.Checked Then
                Try
                    ' The preview view lies in the host document, so a linked row's element can't be shown in it.
                    Dim revitEle As Element = If(GetRevitLineDoc(pathName).IsLinkType, Nothing, mDoc.GetElement(listEleId(0)))

                    ' Preview errors are reported in a message box instead of interrupting the
                    ' grid's focus change.
                    ElementHost1.Child = mPreFamily.PreviewElemShow(revitEle)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try

            End If
        End If

    End Sub
    ''' <summary>
    '''展开全部类型分类
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnExpand_Click(sender As Object, e As EventArgs) Handles btnExpand.Click
        GridView1.ExpandAllGroups()
    End Sub

    Private Sub btnUnExpand_Click(sender As Object, e As EventArgs) Handles btnUnExpand.Click
        GridView1.CollapseAllGroups()
    End Sub

    Private Sub btnTreeExpand_Click(sender As Object, e As EventArgs) Handles btnTreeExpand.Click
        tvwClass.ExpandAll()
    End Sub

    Private Sub btnTreeUnExpand_Click(sender As Object, e As EventArgs) Handles btnTreeUnExpand.Click
        ' Collapses everything, then reopens the root so the specialty nodes stay visible.
        tvwClass.CollapseAll()
        tvwClass.Nodes(0).Expand()
    End Sub

    Private Sub chkShow3D_CheckedChanged(sender As Object, e As EventArgs) Handles chkShow3D.CheckedChanged
        ' Hides the preview panel when unchecked; checking it shows an empty preview until a row
        ' gains focus.
        SplitContainer2.Panel2Collapsed = Not chkShow3D.Checked
        If chkShow3D.Checked Then
            ElementHost1.Child = mPreFamily.PreviewElemShow(Nothing)
            ElementHost1.Child = mPreFamily.PreviewElemShow(Nothing)
        End If

    End Sub

    Private Sub AZClassificationSortShow3DFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Disposes the hosted preview control first, then deletes the preview view, drops the
        ' helper and disposes the external event.
        Dim pre As PreviewControl = TryCast(ElementHost1.Child, PreviewControl)
        If pre IsNot Nothing Then pre.Dispose()
        mPreFamily.DeleteView()
        mPreFamily = Nothing
        mExEvent.Dispose()
    End Sub

    Private Sub btnSkills_Click(sender As Object, e As EventArgs) Handles btnSkills.Click
        Dim frm As New SkillsFrm
        ' A new SkillsFrm is shown non-modal and topmost only when PeltaTia.CommonClass.IsFromOpen
        ' returns False for it.
        If Not PeltaTia.CommonClass.IsFromOpen(frm) Then
            frm.TopMost = True
            frm.Show(New PeltaTia.WindowsHandler)
        End If

    End Sub

    ''' <summary>
    '''查询
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btn_Search_Click(sender As Object, e As EventArgs) Handles btn_Search.Click
        ' Blank or whitespace-only text leaves the current list unchanged. Otherwise ElemName is
        ' filtered from the full list with a case-sensitive substring match, so "wall" does not
        ' match "Wall".
        If Not String.IsNullOrEmpty(txtSearch.Text.Trim) Then
            mSearchCptList = mSortedCptsList.Where(Function(u) u.ElemName.Contains(txtSearch.Text.Trim)).ToList

            Dim issorted As Boolean = False
            If radSorted.Checked Then issorted = True

            If tvwClass.SelectedNode Is Nothing Then
                CptTypeAllotShow(CurrTreeNode, issorted)
            Else
                CptTypeAllotShow(tvwClass.SelectedNode, issorted)
            End If
        End If
    End Sub
    ''' <summary>
    '''还原
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btn_Restore_Click(sender As Object, e As EventArgs) Handles btn_Restore.Click
        ' Points the grid source back at the full list and rebuilds it with the current radio
        ' button and node.
        mSearchCptList = mSortedCptsList
        Dim issorted As Boolean = False
        If radSorted.Checked Then issorted = True

        If tvwClass.SelectedNode Is Nothing Then
            CptTypeAllotShow(CurrTreeNode, issorted)
        Else
            CptTypeAllotShow(tvwClass.SelectedNode, issorted)
        End If
    End Sub
    ''' <summary>
    '''列表双击查看链接文件构件所在位置
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        ' Acts only on a double click inside a data cell of the "AlreadyClass" column: the mouse
        ' position locates the cell, and the elements grouped under the row's ElemId are selected
        ' in Revit.
        If GridView1.FocusedRowHandle < 0 Then Return
        Dim mEvent As MouseEventArgs = e
        If mEvent Is Nothing Then Return
        Dim hitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = GridView1.CalcHitInfo(New System.Drawing.Point(mEvent.X, mEvent.Y))
        If hitInfo.InRowCell = False Then Return
        If hitInfo.Column.FieldName = "AlreadyClass" Then
            'ElemId:选中文档中构件ID     PathName：所属文档
            Dim eleInfo As ElemInfo = GridView1.GetFocusedRow

            Dim revitLinkDoc As RevitLinkDocument = GetRevitLineDoc(eleInfo.PathName)
            Dim DicAllElementId_R_L As Dictionary(Of ElementId, List(Of ElementId)) = DicAllElementId(eleInfo.PathName)
            If DicAllElementId_R_L.ContainsKey(eleInfo.ElemId) Then
                Try
                    Dim IDelem As List(Of ElementId) = DicAllElementId_R_L(eleInfo.ElemId)
                    ' Selection failures are swallowed, so a double click that cannot select gives
                    ' no message.
                    PeltaTia.RevitCommonClass.SetSelectElements(uiApp, IDelem)
                Catch ex As Exception

                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' txtSearch_KeyUp
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtSearch_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSearch.KeyUp
        ' Enter runs the same search as the button.
        If e.KeyCode = Keys.Enter Then
            btn_Search_Click(sender, e)
        End If
    End Sub
    Private Sub cmbRevitLinkModel_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' 获取RevitLink文档
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    Private Function GetRevitLineDoc(path As String) As RevitLinkDocument
        ' Returns the first entry with this PathName, or Nothing when no entry matches.
        Return Me.ListRevitLinkDoc.FirstOrDefault(Function(x) x.PathName = path)
    End Function


End Class
