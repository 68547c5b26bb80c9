' Lets the user choose which Revit parameters to work with. Discipline groups come from an XML
' file, and the category names that have instances in the document appear under each checked group
' in a two-level tree. Checking a category fills the optional field list with the parameters of
' one element per type, and the user moves fields between the optional and selected lists. The
' choices are serialized to JSON as three comma-joined strings, which can be saved to a text file,
' loaded back, or passed on OK to an external-event handler together with the storage object. Init
' must run before the form loads, because Load reads the stored configuration through m_data and
' every Revit query uses _doc.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NewUserControlProjectLorleRel.DevOperatingClass
Imports Newtonsoft.Json
Imports ComponentFunctionLib
Imports RevitGeometryLib
Imports RevitCXConversionLib

Public Class PropertyRetrographyFrm
    Private _doc As Document
    ''' <summary>
    ''' Creates the handler and its ExternalEvent up front so that later button clicks can queue
    ''' work for Revit through Raise. The handler also keeps its own reference to the document.
    ''' </summary>
    Public Sub Init(ByVal doc As Document)
        '新建document
        _doc = doc
        _excelExcute = New ExcelPortExevent()
        _exEvent = ExternalEvent.Create(_excelExcute)
        _excelExcute.doc = doc

        ' Building the storage object is wrapped in a transaction. If it throws, the transaction
        ' is rolled back and m_data stays Nothing, and Load checks for that before reading from
        ' it.
        Dim tx As Transaction = New Transaction(doc, "生成数据集")
        Try
            tx.Start()
            m_data = New RevitLibIxreVik.DataSaveInDataStorage(doc)
            tx.Commit()
        Catch ex As Exception
            tx.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Maps each XML group name to its distinct category names. GetXMLDatas fills it, and
    ''' AddSelectCategoryNode uses it to decide which categories go under each group node.
    ''' </summary>
    Private _xmlDataDic As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Set by the tree expand and collapse handlers once their first call has passed, and reset to
    ''' False at the end of Load.
    ''' </summary>
    Private m_bExpandNode1 As Boolean = False   '第一个树是否展开所有节点
    Private _mBInit1 As Boolean = True
    ''' <summary>
    ''' Backs lbOptionalField; _selectProperties backs lbSelectedField. Fields are moved between the
    ''' two lists as the same objects, and every change is followed by Refresh, because List(Of T)
    ''' raises no change notifications to the bound list boxes.
    ''' </summary>
    Private _allProperties As New List(Of FieldDataClass)
    Private _selectProperties As New List(Of FieldDataClass)

    ''' <summary>
    ''' Names of the checked second-level tree nodes, which are category names. Entries are added
    ''' only after a Contains check, so each name appears once. The removal logic in
    ''' AddNodeProperties reads this list.
    ''' </summary>
    Private _selectNodeNames As List(Of String) = New List(Of String)
    Private _excelExcute As ExcelPortExevent
    Private _exEvent As ExternalEvent
    Private m_data As RevitLibIxreVik.DataSaveInDataStorage
    ''' <summary>
    ''' The order of steps matters here. GetXMLDatas must fill the group combo items and _xmlDataDic
    ''' before LoadDataBySQL checks items and builds tree nodes from them.
    ''' </summary>
    Private Sub PropertyRetrographyFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '获取Xml数据
        GetXMLDatas()
        '可选字段列表添加查询
        AddSearchData()
        '添加属性集合绑定控件，属性反写两个查询控件
        lbOptionalField.DataSource = _allProperties
        lbOptionalField.DisplayMember = "FieldName"
        lbSelectedField.DataSource = _selectProperties
        lbSelectedField.DisplayMember = "FieldName"

        '载入数据
        Dim proStr As String = ""
        ' When m_data is Nothing, proStr stays empty. Deserializing that gives no object, so
        ' LoadDataBySQL returns False and the fallback below runs.
        If m_data IsNot Nothing Then proStr = m_data.GetProperValue("属性反写功能")
        Dim tbData As TbPropertyRetrography = JsonConvert.DeserializeObject(Of TbPropertyRetrography)(proStr)
        Dim bourl As Boolean = LoadDataBySQL(tbData)
        ' With no saved configuration, every group is checked and the tree is built for all of
        ' them.
        If Not bourl Then
            Dim type As New List(Of String)
            ' The handler is detached so that setting CheckState on each item does not rebuild the
            ' tree once per item. The tree is built once after the loop instead.
            RemoveHandler ComboBoxEdit1.EditValueChanged, AddressOf ComboBoxEdit1_EditValueChanged
            '设置所有条件选中
            For Each itm As DevExpress.XtraEditors.Controls.CheckedListBoxItem In ComboBoxEdit1.Properties.Items

                itm.CheckState = CheckState.Checked
                type.Add(itm.Value.ToString)
            Next
            '添加选择过滤器种类的节点
            AddHandler ComboBoxEdit1.EditValueChanged, AddressOf ComboBoxEdit1_EditValueChanged
            AddSelectCategoryNode(type)
        End If
        m_bExpandNode1 = False
    End Sub

    Private Sub GetXMLDatas()

        ComboBoxEdit1.Properties.Items.Clear()
        ' The XML is read from a PropertyConfig folder next to the executing assembly. Each Group
        ' element supplies a combo item, and its Category children supply the names under it.
        Dim xmlPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\PropertyConfig\属性反写.xml"
        Dim document As XElement = XElement.Load(xmlPath)
        Dim groupElement As IEnumerable(Of XElement) = document.Elements("Group")
        Dim elements As IEnumerable(Of XElement)
        For Each element As XElement In groupElement
            Dim groupStr As String = element.Attribute("name").Value
            ComboBoxEdit1.Properties.Items.Add(groupStr)
            Dim dataNames As List(Of String) = Nothing
            ' Groups that share a name merge their category lists in the dictionary. A category
            ' name that already appears under a group is skipped.
            If Not _xmlDataDic.TryGetValue(groupStr, dataNames) Then
                dataNames = New List(Of String)()
                _xmlDataDic.Add(groupStr, dataNames)
            End If
            elements = element.Elements("Category")
            For Each subElement As XElement In elements
                Dim subStr As String = subElement.Attribute("name").Value
                If dataNames.Contains(subStr) Then
                    Continue For
                End If
                dataNames.Add(subStr)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Picks one representative element per type from the elements whose category name is in
    ''' familyNames, so parameters are gathered once per type. For example, three walls of type 101
    ''' and one of type 102 give two elements.
    ''' </summary>
    Private Function GetFamilyInsterce(ByVal elems As List(Of Element), ByVal familyNames As List(Of String)) As List(Of Element)
        Dim list As List(Of Element) = New List(Of Element)()
        Dim typeIds As List(Of Integer) = New List(Of Integer)()
        For Each item As Element In elems
            If item.Category Is Nothing OrElse Not familyNames.Contains(item.Category.Name) Then
                Continue For
            End If
            '族类型是否有基本图元
            If item.GetTypeId IsNot Nothing AndAlso typeIds.Contains(item.GetTypeId.IntegerValue) Then
                Continue For
            End If
            '添加
            list.Add(item)
            typeIds.Add(item.GetTypeId.IntegerValue)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Turns every parameter of the element into a FieldDataClass built from the definition name
    ''' and the integer parameter id. Fields are later matched by that id across elements, so the
    ''' same parameter on several types collapses to one entry.
    ''' </summary>
    Private Function GetProperties(ByVal elem As Element) As List(Of FieldDataClass)
        Dim list As List(Of FieldDataClass) = New List(Of FieldDataClass)()
        For Each parameter As Parameter In elem.Parameters
            '添加
            list.Add(New FieldDataClass(parameter.Definition.Name, CInt(parameter.Id.IntegerValue.ToString)))
        Next
        Return list
    End Function

    ''' <summary>
    ''' Syncs the top-level tree nodes with filterNames, and removes entries from the caller's list
    ''' as it goes. Group nodes not in the list are deleted, and names that already have a node are
    ''' removed from filterNames so only new groups get built. For example, with nodes A and B and a
    ''' filter of A and C, B is deleted, A is kept, and only C is built. The loop runs backwards so
    ''' RemoveAt does not shift the nodes still to be visited.
    ''' </summary>
    Private Sub AddSelectCategoryNode(ByVal filterNames As List(Of String))

        Dim intUBound As Integer = TreeList1.Nodes.Count - 1
        For i As Integer = intUBound To 0 Step -1
            Dim treeNode As DevExpress.XtraTreeList.Nodes.TreeListNode = TreeList1.Nodes(i)
            Dim ss As String = treeNode.GetDisplayText(0)
            If Not filterNames.Contains(ss) Then
                TreeList1.Nodes.RemoveAt(i)
                Continue For
            End If
            filterNames.Remove(ss)
        Next
        If filterNames.Count = 0 Then
            Return
        End If
        ' Only categories with at least one non-type element in the document get a child node.
        Dim elems As List(Of Element) = New FilteredElementCollector(_doc).WhereElementIsNotElementType.ToList
        Dim categoryNode As DevExpress.XtraTreeList.Nodes.TreeListNode
        For Each kvp As KeyValuePair(Of String, List(Of String)) In _xmlDataDic

            Dim parentStr As String = kvp.Key

            Dim subStrDatas As List(Of String) = kvp.Value
            If Not filterNames.Contains(parentStr) Then
                Continue For
            End If
            Dim tempStrs As List(Of String) = New List(Of String)()

            categoryNode = TreeList1.AppendNode(New Object() {parentStr}, -1)
            For Each item As Element In elems
                If item.Category Is Nothing OrElse Not subStrDatas.Contains(item.Category.Name) Then
                    Continue For
                End If
                ' tempStrs keeps one child node per category name under the current group, even
                ' though many elements share a category.
                If tempStrs.Contains(item.Category.Name) Then
                    Continue For

                End If
                tempStrs.Add(item.Category.Name)
                Dim categoryNode1 As DevExpress.XtraTreeList.Nodes.TreeListNode = TreeList1.AppendNode(New Object() {item.Category.Name}, categoryNode)
            Next
            ' A group whose categories have no instances in the document would be left empty, so
            ' its node is removed.
            If categoryNode.Nodes.Count <= 0 Then
                TreeList1.Nodes.Remove(categoryNode)
            End If
        Next
        TreeList1.ExpandAll()

    End Sub
    '设置下拉框属性搜索功能
    Private Sub AddSearchData()
        ' Binds the search box to the optional field list with a Contains filter and no drop-down,
        ' so typing filters lbOptionalField in place.
        Me.txt_search.Client = lbOptionalField
        Me.txt_search.Properties.FilterCondition = DevExpress.Data.Filtering.FilterCondition.Contains
        Me.txt_search.Properties.ShowClearButton = False
        Me.txt_search.Properties.ShowDropDown = DevExpress.XtraEditors.Controls.ShowDropDown.Never
        Me.txt_search.Properties.ShowMRUButton = False
        Me.txt_search.Properties.AllowRemoveMRUItems = False
        Me.txt_search.Properties.ShowSearchButton = True
        Me.txt_search.Properties.DropDownRows = 12
        Me.txt_search.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
    End Sub

    '添加过滤器时触发
    Private Sub ComboBoxEdit1_EditValueChanged(sender As Object, e As EventArgs) Handles ComboBoxEdit1.EditValueChanged

        '获取已经选择的过滤器名字
        Dim strings1 As List(Of String) = New List(Of String)()
        ' Collects the checked group names and rebuilds the tree from them. Any remembered checked
        ' category whose node has gone from the rebuilt tree is then dropped, and its fields are
        ' removed from both lists.
        For Each item As DevExpress.XtraEditors.Controls.CheckedListBoxItem In ComboBoxEdit1.Properties.Items

            If item.CheckState = CheckState.Checked Then
                strings1.Add(item.Value)
            End If
        Next
        '添加过滤器种类节点
        AddSelectCategoryNode(strings1)

        '获取过滤器所属名字
        Dim elems As List(Of Element) = New FilteredElementCollector(_doc).WhereElementIsNotElementType.ToList
        Dim newNodeNames As List(Of String) = New List(Of String)()
        Dim intUBound As Integer = _selectNodeNames.Count - 1

        ' The loop runs backwards because matching entries are removed from _selectNodeNames by
        ' index inside it.
        For i As Integer = intUBound To 0 Step -1
            Dim itmName As String = _selectNodeNames(i)
            '判断是在新勾选的树节点里存在
            Dim bourl As Boolean = False

            For Each parentNode As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes
                For Each treeNode As DevExpress.XtraTreeList.Nodes.TreeListNode In parentNode.Nodes
                    Dim ss As String = treeNode.GetDisplayText(0)
                    If ss = itmName Then
                        bourl = True
                        Exit For
                    End If
                Next
                If bourl Then
                    Exit For
                End If
            Next
            '不存在了，移除该条属性
            If Not bourl Then
                newNodeNames.Add(itmName)
                _selectNodeNames.RemoveAt(i)
            End If
        Next
        '移除不需要的属性
        If newNodeNames.Count > 0 Then
            AddNodeProperties(elems, newNodeNames, False)
        End If

        lbOptionalField.Refresh()
        lbSelectedField.Refresh()
    End Sub
    Private Sub ComboBoxEdit1_CustomDisplayText(sender As Object, e As DevExpress.XtraEditors.Controls.CustomDisplayTextEventArgs) Handles ComboBoxEdit1.CustomDisplayText
        ' With more than one group checked, a fixed label is shown, and with none checked, another
        ' label is shown. With exactly one checked, the control's default text stays.
        Dim lst As List(Of Object) = ComboBoxEdit1.Properties.Items.GetCheckedValues
        If lst.Count > 1 Then
            e.DisplayText = "<多个>"
        ElseIf lst Is Nothing OrElse lst.Count = 0 Then
            e.DisplayText = "<均不显示>"
        End If
    End Sub

    ''' <summary>
    ''' Adds (status True) or removes (status False) the fields of the given category names. When
    ''' adding, a field goes into _allProperties only if its FieldId is in neither list. For
    ''' example, re-adding a category whose field 12 is already selected leaves field 12 where it
    ''' is.
    ''' </summary>
    Private Sub AddNodeProperties(ByVal elems As List(Of Element), ByVal names As List(Of String), ByVal status As Boolean)
        If names Is Nothing OrElse names.Count = 0 Then
            Return
        End If
        Dim elements As List(Of Element) = GetFamilyInsterce(elems, names)

        Dim properties As List(Of FieldDataClass) = New List(Of FieldDataClass)()
        For Each element As Element In elements
            properties.AddRange(GetProperties(element))
        Next
        If properties.Count = 0 Then
            Return
        End If

        ' Checking both lists keeps a field that the user has already selected from reappearing in
        ' the optional list.
        If status Then
            For Each itmData As FieldDataClass In properties
                '判断是否已经存在了
                Dim bourl As Boolean = False
                For Each itm As FieldDataClass In _selectProperties
                    If itm.FieldId = itmData.FieldId Then
                        bourl = True
                        Exit For
                    End If
                Next
                If bourl Then
                    Continue For
                End If
                For Each itm As FieldDataClass In _allProperties
                    If itm.FieldId = itmData.FieldId Then
                        bourl = True
                        Exit For
                    End If
                Next
                If bourl Then
                    Continue For
                End If
                _allProperties.Add(itmData)
            Next
        Else
            ' Removal is by FieldId. A field shared with a category that is still checked is kept.
            Dim keepProperties As New List(Of FieldDataClass)
            ' This relies on callers removing the unchecked names from _selectNodeNames before the
            ' call, so that the names left in it are the ones still checked.
            For Each keepElem As Element In GetFamilyInsterce(elems, _selectNodeNames)
                keepProperties.AddRange(GetProperties(keepElem))
            Next
            For Each itmData As FieldDataClass In properties
                ' Once both lists are empty, there is nothing left to remove.
                If _selectProperties.Count = 0 AndAlso _allProperties.Count = 0 Then
                    Exit For
                End If
                If keepProperties.Exists(Function(k) k.FieldId = itmData.FieldId) Then
                    Continue For
                End If

                ' Every entry with a matching FieldId is removed. Both removal loops run backwards
                ' so RemoveAt does not skip items.
                Dim intUBound As Integer = _allProperties.Count - 1
                For j As Integer = intUBound To 0 Step -1
                    Dim data As FieldDataClass = _allProperties(j)
                    If data.FieldId <> itmData.FieldId Then
                        Continue For
                    End If
                    _allProperties.RemoveAt(j)
                Next

                Dim intUBound1 As Integer = _selectProperties.Count - 1
                For j As Integer = intUBound1 To 0 Step -1
                    Dim data As FieldDataClass = _selectProperties(j)
                    If data.FieldId <> itmData.FieldId Then
                        Continue For
                    End If
                    _selectProperties.RemoveAt(j)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' The first call only clears _mBInit1; every later collapse or expand sets m_bExpandNode1.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        If _mBInit1 Then
            _mBInit1 = False
        Else
            m_bExpandNode1 = True
        End If
    End Sub

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        If _mBInit1 Then
            _mBInit1 = False
        Else
            m_bExpandNode1 = True
        End If
    End Sub


    '添加按钮单击事件
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click

        ' With nothing selected in the optional list, the click does nothing.
        If lbOptionalField.SelectedIndex < 0 Then
            Return
        End If

        Dim list As List(Of FieldDataClass) = New List(Of FieldDataClass)

        ' Every selected item is taken, so a multi-selection moves all its fields at once.
        For Each item As Object In lbOptionalField.SelectedItems

            If item Is Nothing Then
                Continue For
            End If

            list.Add(item)
        Next

        '添加到已选择属性集合
        _selectProperties.AddRange(list)
        '所有属性集合移除已选择的属性
        For Each data As FieldDataClass In list

            If data Is Nothing Then
                Continue For
            End If
            _allProperties.Remove(data)
        Next
        ' After a multi-item move, the selection is cleared rather than left on whichever item
        ' moved into its place.
        If list.Count > 1 Then
            lbOptionalField.SelectedIndex = -1
        End If
        '排序
        _selectProperties.Sort(New DataClassComparer)

        ' Both list boxes are refreshed because their bound lists changed without notifying them.
        lbOptionalField.Refresh()
        lbSelectedField.Refresh()

        '刷新搜索控件
        DoSearch()
    End Sub

    ''' <summary>
    ''' Re-applies the current search text to the changed list contents. The text is cleared, the
    ''' search box is unbound and rebound through AddSearchData, and the text is then restored. With
    ''' no search value, nothing is done.
    ''' </summary>
    Private Sub DoSearch()
        Dim lst As Object = txt_search.EditValue
        If lst Is Nothing Then Return
        txt_search.Text = ""
        txt_search.EditValue = Nothing
        txt_search.Client = Nothing
        '可选字段列表添加查询
        AddSearchData()
        txt_search.Text = lst.ToString
        txt_search.EditValue = lst
    End Sub

    '删除按钮单击事件
    Private Sub btnDele_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDele.Click
        ' Mirrors btnAdd_Click in the other direction, moving the selected fields back to the
        ' optional list and sorting it.
        If lbSelectedField.SelectedIndex < 0 Then
            Return
        End If

        Dim list As List(Of FieldDataClass) = New List(Of FieldDataClass)

        For Each item As Object In lbSelectedField.SelectedItems

            If item Is Nothing Then
                Continue For
            End If
            list.Add(item)
        Next

        '添加到所有属性集合
        _allProperties.AddRange(list)
        '已选择属性集合移除已选择的属性
        For Each data As FieldDataClass In list

            If data Is Nothing Then
                Continue For
            End If
            _selectProperties.Remove(data)
        Next
        If list.Count > 1 Then
            lbSelectedField.SelectedIndex = -1
        End If
        '排序
        _allProperties.Sort(New DataClassComparer)

        lbOptionalField.Refresh()
        lbSelectedField.Refresh()


        '刷新搜索控件
        DoSearch()

    End Sub

    '全选按钮事件
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectAll.Click
        '添加到已选择属性集合
        _selectProperties.AddRange(_allProperties)
        '所有属性集合清空
        _allProperties.Clear()

        '排序
        _selectProperties.Sort(New DataClassComparer)

        ' Every optional field has been moved to the selected list, so both boxes need a refresh.
        lbOptionalField.Refresh()
        lbSelectedField.Refresh()

        '刷新搜索控件
        DoSearch()
    End Sub

    '全清按钮事件
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        '添加到所有属性集合
        _allProperties.AddRange(_selectProperties)
        '已选择属性集合清空
        _selectProperties.Clear()

        '排序
        _allProperties.Sort(New DataClassComparer)

        ' The reverse of select-all: the selected list is emptied into the optional list.
        lbOptionalField.Refresh()
        lbSelectedField.Refresh()


        '刷新搜索控件
        DoSearch()
    End Sub

    '载入配置
    Private Sub btnLoadConfiguration_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoadConfiguration.Click
        ' Loading replaces the current state, so every group is unchecked and the tree and both
        ' field lists are emptied before the file is applied.
        Dim opfDlg As OpenFileDialog = New OpenFileDialog()
        opfDlg.Title = "载入配置文件"
        opfDlg.Filter = "配置文件(*.txt) |*.txt"
        If opfDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return

        '全不勾选
        For Each itm As DevExpress.XtraEditors.Controls.CheckedListBoxItem In ComboBoxEdit1.Properties.Items

            itm.CheckState = CheckState.Unchecked

        Next
        ' Remembered checked categories and tree nodes are cleared, as LoadDataBySQL only adds to them.
        _selectNodeNames.Clear()
        ' The tree is cleared so that AddSelectCategoryNode rebuilds every group named in the file
        ' instead of keeping stale nodes.
        TreeList1.Nodes.Clear()
        _allProperties.Clear()
        _selectProperties.Clear()


        Dim fileContent As String = System.IO.File.ReadAllText(opfDlg.FileName)
        Dim tbData As TbPropertyRetrography = JsonConvert.DeserializeObject(Of TbPropertyRetrography)(fileContent)
        LoadDataBySQL(tbData)
    End Sub

    ''' <summary>
    ''' Applies a configuration: it checks the groups, builds their tree nodes, checks the saved
    ''' categories, fills the optional fields, and then moves the saved field ids into the selected
    ''' list. It returns False only when obj is Nothing, because Split always yields at least one
    ''' element; an empty string gives one empty entry.
    ''' </summary>
    Private Function LoadDataBySQL(ByVal obj As TbPropertyRetrography) As Boolean
        '获取所有构件
        Dim elems As List(Of Element) = New FilteredElementCollector(_doc).WhereElementIsNotElementType.ToList

        Dim selectCategorys As List(Of String) = New List(Of String)()

        Dim selectFamilyNames As List(Of String) = New List(Of String)()

        Dim selectPropertyIds As List(Of String) = New List(Of String)()
        If obj IsNot Nothing Then
            ' Each saved value is a comma-joined string, as written by SaveData.
            selectCategorys.AddRange(obj.Selectcategorys.Split(",").ToList)
            selectFamilyNames.AddRange(obj.Selectfamilys.Split(",").ToList)
            selectPropertyIds.AddRange(obj.Selectfieldids.Split(",").ToList)
        End If

        ' Without a configuration, nothing is checked, so the caller can fall back to its own
        ' defaults.
        If selectCategorys.Count = 0 Then Return False

        '勾选所有选中的专业
        For Each itm As DevExpress.XtraEditors.Controls.CheckedListBoxItem In ComboBoxEdit1.Properties.Items

            If Not selectCategorys.Contains(itm.Value.ToString) Then
                Continue For
            End If

            ' Groups are matched by the item value text, so a group renamed in the XML is no
            ' longer restored.
            itm.CheckState = CheckState.Checked
        Next

        '创建所有节点并勾选
        AddSelectCategoryNode(selectCategorys)

        '勾选所有选中的类别
        '遍历第一层节点
        For Each firstNode As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes
            '遍历第二层节点
            For Each secondNode As DevExpress.XtraTreeList.Nodes.TreeListNode In firstNode.Nodes
                '节点名
                Dim treeNode As DevExpress.XtraTreeList.Nodes.TreeListNode = secondNode

                ' Categories are matched by display text, the same text SaveData writes.
                Dim strF As String = treeNode.GetDisplayText(0)
                If Not selectFamilyNames.Contains(strF) Then
                    Continue For
                End If
                treeNode.Checked = True
                If Not _selectNodeNames.Contains(treeNode.GetDisplayText(0)) Then
                    _selectNodeNames.Add(treeNode.GetDisplayText(0))
                End If
            Next
        Next

        '添加必选／可选字段
        AddNodeProperties(elems, selectFamilyNames, True)

        '所选择属性
        For Each itmFieldId As String In selectPropertyIds
            ' Each saved id is searched for in _allProperties. An id with no matching field, for
            ' example a parameter no longer present on any element, is skipped.
            Dim dataItem As FieldDataClass = Nothing

            For Each itm As FieldDataClass In _allProperties

                If itm.FieldId <> itmFieldId Then Continue For

                dataItem = itm
                Exit For
            Next

            If dataItem Is Nothing Then
                Continue For
            End If

            ' The field is moved rather than copied, so it appears in only one of the two boxes.
            _selectProperties.Add(dataItem)
            _allProperties.Remove(dataItem)

        Next

        ComboBoxEdit1.Refresh()
        lbOptionalField.Refresh()
        lbSelectedField.Refresh()

        Return True
    End Function


    ''' <summary>
    ''' The persisted shape: three comma-joined strings for group names, category names and field
    ''' ids, for example Selectcategorys "A,B", Selectfamilys "Walls" and Selectfieldids "12,34".
    ''' Empty strings are the defaults.
    ''' </summary>
    Public Class TbPropertyRetrography
        Public Selectcategorys As String = ""
        Public Selectfamilys As String = ""
        Public Selectfieldids As String = ""
    End Class
    '保存配置
    Private Sub btnSaveConfiguration_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveConfiguration.Click
        ' The same JSON that OK hands to the handler is written to a text file of the user's
        ' choosing.
        Dim savfDlg As SaveFileDialog = New SaveFileDialog()
        savfDlg.Title = "保存配置文件"
        savfDlg.Filter = "配置文件(*.txt) |*.txt"
        If Not savfDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Return

        Dim dataStr As String

        dataStr = SaveData()

        System.IO.File.WriteAllText(savfDlg.FileName, dataStr)
        MessageBox.Show("保存配置成功", "提示")
    End Sub

    '确定
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        ' The JSON and the storage object are copied onto the handler before Raise. Raise only
        ' queues the request, so the form can close at once and the handler still has what it
        ' needs when Revit runs it.
        Dim prothttr As String = SaveData()
        _excelExcute.SaveValue = prothttr
        _excelExcute.m_data = m_data
        _excelExcute.type = "save"
        _exEvent.Raise()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the JSON from the current UI state. Groups follow the combo item order, categories
    ''' follow tree order, and field ids follow _selectProperties, which stays sorted by name. The
    ''' trailing comma is trimmed, and a part with nothing chosen stays an empty string.
    ''' </summary>
    Private Function SaveData() As String
        Dim selectCategorys As String = ""
        '选中的专业
        For Each itm As DevExpress.XtraEditors.Controls.CheckedListBoxItem In ComboBoxEdit1.Properties.Items

            If Not itm.CheckState = CheckState.Checked Then
                Continue For
            End If

            selectCategorys += itm.Value & ","
        Next
        ' The IsNullOrEmpty check means an empty result is saved as an empty string.
        If Not String.IsNullOrEmpty(selectCategorys) Then
            selectCategorys = selectCategorys.TrimEnd(",")
        End If

        '选中类别
        Dim selectFamilyNames As String = ""
        '遍历第一层节点
        For Each firstNode As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes

            '遍历第二层节点
            For Each secondNode As DevExpress.XtraTreeList.Nodes.TreeListNode In firstNode.Nodes

                '第二层节点是否选中
                Dim bCheck As Boolean = secondNode.Checked

                If Not bCheck Then Continue For

                selectFamilyNames += secondNode.GetDisplayText(0) & ","

            Next

        Next
        If Not String.IsNullOrEmpty(selectFamilyNames) Then
            selectFamilyNames = selectFamilyNames.TrimEnd(",")
        End If

        Dim selectPropertyIds As String = ""
        '获取已选属性的id
        For Each dataItem As FieldDataClass In _selectProperties
            selectPropertyIds += dataItem.FieldId & ","
        Next

        If Not String.IsNullOrEmpty(selectPropertyIds) Then
            selectPropertyIds = selectPropertyIds.TrimEnd(",")
        End If

        Dim tbdta As New TbPropertyRetrography()
        tbdta.Selectcategorys = selectCategorys
        tbdta.Selectfamilys = selectFamilyNames
        tbdta.Selectfieldids = selectPropertyIds


        Return JsonConvert.SerializeObject(tbdta)

    End Function

    '导出EXCEL
    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExport.Click

        ' Gathers the ids of every element whose category node is checked and passes them to the
        ' handler with the selected fields. The export runs later, when Revit processes the raised
        ' event.
        Dim idLst As New List(Of Integer)
        Dim elems As List(Of Element) = New FilteredElementCollector(_doc).WhereElementIsNotElementType.ToList

        '选中类别
        Dim selectFamilyNames As New List(Of String)
        '遍历第一层节点
        For Each firstNode As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes

            '遍历第二层节点
            For Each secondNode As DevExpress.XtraTreeList.Nodes.TreeListNode In firstNode.Nodes

                '第二层节点是否选中
                Dim bCheck As Boolean = secondNode.Checked

                If Not bCheck Then Continue For

                selectFamilyNames.Add(secondNode.GetDisplayText(0))

            Next

        Next


        ' Every instance in a checked category is included, not only the one-per-type
        ' representatives used for listing fields.
        For Each elem As Element In elems

            If elem.Category Is Nothing OrElse Not selectFamilyNames.Contains(elem.Category.Name) Then

                Continue For
            End If
            idLst.Add(elem.Id.IntegerValue)

        Next
        Dim properData As New ProperDataClass(_selectProperties, idLst)

        _excelExcute.ProperData = properData
        _excelExcute.type = "export"
        _exEvent.Raise()

    End Sub
    ''' <summary>
    ''' Only the mode is set before raising; the handler does the rest from its own state.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImport.Click
        _excelExcute.type = "import"
        _exEvent.Raise()
    End Sub
    Private Sub btnProperCheck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnProperCheck.Click

    End Sub
    ''' <summary>
    ''' The first pass finds categories that were just unchecked: Remove returns True only for names
    ''' still remembered, and their fields are then removed. The second pass sends every checked
    ''' name to AddNodeProperties, which skips field ids already in either list, so categories that
    ''' were already checked add nothing twice.
    ''' </summary>
    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        SetCheckedChildNodes(e.Node, e.Node.CheckState)
        SetCheckedParentNodes(e.Node, e.Node.CheckState)
        Dim elems As List(Of Element) = New FilteredElementCollector(_doc).WhereElementIsNotElementType.ToList
        Dim newNodeNames As List(Of String) = New List(Of String)
        Dim bourl As Boolean = False
        newNodeNames.Clear()
        '查找移除的勾选节点
        For Each firstNode As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes

            '遍历第二层节点
            For Each treeNode As DevExpress.XtraTreeList.Nodes.TreeListNode In firstNode.Nodes

                '第二层节点是否选中
                bourl = treeNode.Checked
                If bourl Then Continue For

                If Not _selectNodeNames.Remove(treeNode.GetDisplayText(0)) Then
                    Continue For
                End If

                newNodeNames.Add(treeNode.GetDisplayText(0))

            Next
        Next
        '移除不需要的属性
        If newNodeNames.Count > 0 Then
            ' Removal has to run while _selectNodeNames no longer holds the unchecked names, so
            ' that fields shared with still-checked categories are kept.
            AddNodeProperties(elems, newNodeNames, False)
        End If
        newNodeNames.Clear()


        '添加勾选节点
        For Each firstNode As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes

            '遍历第二层节点
            For Each treeNode As DevExpress.XtraTreeList.Nodes.TreeListNode In firstNode.Nodes

                '第二层节点是否选中
                bourl = treeNode.Checked

                '是否已经存在
                If bourl Then
                    If Not _selectNodeNames.Contains(treeNode.GetDisplayText(0)) Then
                        _selectNodeNames.Add(treeNode.GetDisplayText(0))
                    End If
                Else
                    Continue For
                End If
                newNodeNames.Add(treeNode.GetDisplayText(0))

            Next

        Next

        '添加新的字段
        If newNodeNames.Count > 0 Then
            AddNodeProperties(elems, newNodeNames, True)
        End If

        ' Both lists are re-sorted because added fields were appended at the end.
        _allProperties.Sort(New DataClassComparer)
        _selectProperties.Sort(New DataClassComparer)

        lbOptionalField.Refresh()
        lbSelectedField.Refresh()
    End Sub

    ''' <summary>
    ''' Orders fields by FieldName using current-culture string comparison. It is used to sort both
    ''' lists after every move or change.
    ''' </summary>
    Public Class DataClassComparer
        Implements IComparer(Of FieldDataClass)

        Public Function Compare(ByVal x As FieldDataClass, ByVal y As FieldDataClass) As Integer Implements IComparer(Of FieldDataClass).Compare

            Dim compareResult As Integer = String.Compare(x.FieldName, y.FieldName, System.StringComparison.CurrentCulture)
            If compareResult = 0 Then
                compareResult = String.Compare(x.FieldName, y.FieldName, System.StringComparison.CurrentCulture)
            End If

            Return compareResult
        End Function
    End Class
End Class
