' Shows the result of a type-replacement run as a two-level tree with a modified root and an
' unmodified root, each holding one row per element, where Tag keeps the old or current type name
' and Tag1 the target name. The rows come either from an ElementReplaceBLL result, which is
' written to the document right away, or from a list saved earlier. On load, elements under the
' unmodified root are colored red in the active view and in the grid. ApplyData writes edited
' names back by switching or duplicating types, moves rows that now match to the modified root,
' and saves the list again. Closing the form resets the view colors.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports RevitDevHelper

''' <summary>
''' Rows are placed by ParentID: -10 for the two roots, -1 under the modified root (ID -1) and -2
''' under the unmodified root (ID -2). Several handlers below test these values instead of tree
''' levels.
''' </summary>
Public Class ElementReplaceReportForm
    Private _replaceBll As ElementReplaceBLL
    ''' <summary>
    ''' Read once when the form is built; every lookup and transaction in this form uses this
    ''' document.
    ''' </summary>
    Dim doc As Document = RevitData.Revit.Doc

    ''' <summary>
    ''' Bound to treeReport, so grid edits change these items directly, and SaveData persists this
    ''' same list.
    ''' </summary>
    Dim _treeListData As List(Of TreeNodeItem) = New List(Of TreeNodeItem)
    ''' <summary>
    ''' Both counters are recomputed by RefreshFormView for the three count labels.
    ''' </summary>
    Dim _allElementCount As Integer = 0
    Dim _handledElemCount As Integer = 0

    Private _elemViewSettingBll As ElementViewSettingBLL

    Const _nameRegexStr As String = "^[A-Za-z0-9-+*：()（）【】"""".，。《》= &^%$#@!\s\u4E00-\u9FA5]+$"

    Private _targetType As TargetType = TargetType.柱

    ''' <summary>
    ''' Read by btnMultiEdit_Click after MultiEditNameForm returns OK. It is public, so code outside
    ''' the form can assign it.
    ''' </summary>
    Public PreNameStr As String = String.Empty
    ''' <summary>
    ''' 0-前缀+原名称;1-前缀
    ''' </summary>
    ''' <remarks></remarks>
    Public ReplaceNameType As Byte = 0

    ''' <summary>
    ''' 从图纸目录视图跳转过来
    ''' </summary>
    ''' <param name="ReplaceBll"></param>
    ''' <remarks></remarks>
    Public Sub New(ReplaceBll As ElementReplaceBLL)
        InitializeComponent()
        ' _replaceBll is set only on this path; the saved-list constructor leaves it Nothing.
        _replaceBll = ReplaceBll
        _targetType = ReplaceBll.TargetType
        Call LoadTreeData()
        '保存中间结果
        Using ts As New Transaction(doc)
            ' The first save gets its own transaction because SaveData writes to the document's
            ' DataStorage.
            ts.Start("save data")
            SaveData()
            ts.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' 从已生成的报告继续编辑
    ''' </summary>
    ''' <param name="listData">数据</param>
    ''' <remarks></remarks>
    Public Sub New(listData As List(Of ComponentFunctionLib.TreeNodeItem))
        InitializeComponent()
        ' The saved list is bound as it is, and nothing is written to the model until ApplyData
        ' runs.
        _treeListData = listData
        treeReport.DataSource = _treeListData
        treeReport.ExpandAll()
    End Sub

    Private Sub BeamReplaceReportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '初始化窗体显示
        Call RefreshFormView()
        '设置修改过的构件的显示
        Dim changedElemIds As List(Of ElementId) = New List(Of ElementId)
        ' Only rows under the unmodified root whose element still exists are collected, so rows
        ' for deleted elements get no override.
        For Each treeNode In _treeListData
            If treeNode.ParentID = -2 AndAlso doc.GetElement(New ElementId(treeNode.ID)) IsNot Nothing Then changedElemIds.Add(New ElementId(treeNode.ID))
        Next
        If changedElemIds.Count > 0 Then
            ' Kept in a field so ApplyData can clear one element's color once it becomes modified,
            ' and FormClosed can clear the rest.
            _elemViewSettingBll = New ElementViewSettingBLL(doc, changedElemIds, doc.ActiveView)
            Using ts As New Transaction(doc)
                ts.Start("apply new setting")
                ' RGB 255,80,80 matches the row color in treeReport_CustomDrawNodeCell, so the
                ' model and the grid agree.
                _elemViewSettingBll.ApplyNewSetting(New Color(255, 80, 80), False)
                ts.Commit()
            End Using
        End If
    End Sub

    Private Sub LoadTreeData()

        '建立树
        Dim changedNode As New TreeNodeItem(-1, -10, "已修改", 0)
        ' Both roots hang from ParentID -10, which no row uses as an ID, so they sit at the top
        ' level. RefreshFormView subtracts these two when counting.
        Dim unchangedNode As New TreeNodeItem(-2, -10, "未修改", 0)
        _treeListData.Add(changedNode)
        _treeListData.Add(unchangedNode)

        '已修改的
        For Each elm As ElementReplaceItem In _replaceBll.ListRealResult
            ' One replacement result can cover several elements, and each element gets its own row
            ' with the result's original name in Tag and its new name in Tag1.
            For Each elmId In elm.ListElemIds
                Dim elem As Element = doc.GetElement(elmId)
                Dim newNode As New TreeNodeItem(elmId.IntegerValue, -1, elem.Id.ToString, 0)
                newNode.Tag = elm.OriginName
                newNode.Tag1 = elm.Name
                _treeListData.Add(newNode)
            Next
        Next
        '没有修改的        
        Dim idsToSearch As List(Of ElementId) = IIf(_replaceBll.ListSelectedIds.Count > 0, _replaceBll.ListSelectedIds, _replaceBll.ListElementIds)
        ' The user's selection is used when it is not empty, otherwise the full element list. Any
        ' id already placed under the modified root is excluded, so each element appears once.
        Dim unchangedIds = idsToSearch.Where(Function(e) Not _treeListData.Exists(Function(n) n.ID = e.IntegerValue))
        If unchangedIds IsNot Nothing AndAlso unchangedIds.Count > 0 Then
            For Each eid In unchangedIds
                Dim elem As Element = doc.GetElement(eid)
                Dim newNode As New TreeNodeItem(eid.IntegerValue, -2, eid.ToString, 0)
                ' Unmodified rows keep the current type name in Tag and leave Tag1 empty, so
                ' ApplyData skips them until a name is entered.
                newNode.Tag = doc.GetElement(elem.GetTypeId())?.Name
                _treeListData.Add(newNode)
            Next
        End If

        treeReport.DataSource = _treeListData
        treeReport.ExpandAll()
    End Sub

    Private Sub RefreshSymbolCombobox(elem As Element)
        cbxNewName.Items.Clear()
        Dim result As IEnumerable(Of String) = Nothing
        Dim fn As String = Nothing
        ' The current type's family limits the choices. When the type is not found, fn stays
        ' Nothing and the filter lets every type of the category group through.
        Dim elemType As ElementType = doc.GetElement(elem.GetTypeId())
        If elemType IsNot Nothing Then fn = elemType.FamilyName
        ' Each branch covers one category group: structural framing, structural and architectural
        ' columns together, walls through WallType, and doors with windows together. Each branch
        ' yields the names of types in the same family.
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then
            result = New FilteredElementCollector(doc) _
                    .OfCategory(BuiltInCategory.OST_StructuralFraming) _
                    .OfClass(GetType(FamilySymbol)) _
                    .Where(Function(el As Element)
                               ' The assignment relies on an implicit conversion from Element to
                               ' ElementType.
                               Dim et As ElementType = el
                               Return String.IsNullOrEmpty(fn) OrElse et.FamilyName.Equals(fn)
                           End Function) _
                    .Select(Function(el As Element) el.Name)
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Columns Then
            result = New FilteredElementCollector(doc) _
                    .OfClass(GetType(FamilySymbol)) _
                    .WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns})) _
                    .Where(Function(el As Element)
                               Dim et As ElementType = el
                               Return String.IsNullOrEmpty(fn) OrElse et.FamilyName.Equals(fn)
                           End Function) _
                    .Select(Function(el As Element) el.Name)
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Walls Then
            result = New FilteredElementCollector(doc) _
                    .OfClass(GetType(WallType)) _
                    .OfCategory(BuiltInCategory.OST_Walls) _
                    .Where(Function(el As Element)
                               Dim et As ElementType = el
                               Return String.IsNullOrEmpty(fn) OrElse et.FamilyName.Equals(fn)
                           End Function) _
                    .Select(Function(el As Element) el.Name)
        ElseIf elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
            result = New FilteredElementCollector(doc) _
                    .OfClass(GetType(FamilySymbol)) _
                    .WherePasses(New ElementMulticategoryFilter({BuiltInCategory.OST_Doors, BuiltInCategory.OST_Windows})) _
                    .Where(Function(el As Element)
                               Dim et As ElementType = el
                               Return String.IsNullOrEmpty(fn) OrElse et.FamilyName.Equals(fn)
                           End Function) _
                    .Select(Function(el As Element) el.Name)
        End If
        cbxNewName.Items.AddRange(result.ToList)
    End Sub

    Private Sub RefreshFormView()
        '组件数量
        _allElementCount = _treeListData.Count - 2
        Dim changedNodes = _treeListData.Where(Function(n) n.ParentID = -1)
        If changedNodes IsNot Nothing Then _handledElemCount = changedNodes.Count
        lblElementCount.Text = "共有构件数量：" & _allElementCount.ToString & "个"
        lblChangedCount.Text = "已修改名称：" & _handledElemCount.ToString & "个"
        lblUnchangeCount.Text = "未修改名称：" & (_allElementCount - _handledElemCount).ToString & "个"

    End Sub

    ''' <summary>
    ''' Double-clicking an element row selects that element in Revit and zooms the view to it; root
    ''' rows (Level 0) are ignored.
    ''' </summary>
    Private Sub treeReport_DoubleClick(sender As Object, e As EventArgs) Handles treeReport.DoubleClick
        If treeReport.FocusedNode IsNot Nothing Then
            If treeReport.FocusedNode.Level > 0 Then
                Dim foucsNodeItem As TreeNodeItem = treeReport.GetDataRecordByNode(treeReport.FocusedNode)
                Dim elem As Element = doc.GetElement(New ElementId(foucsNodeItem.ID))
                If elem IsNot Nothing Then
                    RevitDevHelper.RevitData.Revit.UIDoc.Selection.SetElementIds(New ElementId() {elem.Id})
                    RevitDevHelper.RevitData.Revit.UIDoc.ShowElements(New ElementId() {elem.Id})
                End If
            End If
        End If
    End Sub

    Private Sub treeReport_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles treeReport.FocusedNodeChanged

    End Sub

    Private Sub treeReport_CustomDrawNodeCell(sender As Object, e As CustomDrawNodeCellEventArgs) Handles treeReport.CustomDrawNodeCell
        Dim node As TreeNodeItem = treeReport.GetDataRecordByNode(e.Node)
        ' Selected rows keep the selection color, so the red fill does not hide which row is
        ' selected.
        If node.ParentID = -2 AndAlso Not e.Node.Selected Then
            e.Appearance.BackColor = System.Drawing.Color.FromArgb(255, 80, 80)
        End If
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' ApplyData is not called directly; it is handed to ExterEventHandler, which calls it with
        ' a UIApplication.
        ExterEventHandler.Raise(AddressOf ApplyData)
    End Sub

    ''' <summary>
    ''' 将界面修改的名称修改到模型中
    ''' </summary>
    ''' <param name="uiapp"></param>
    ''' <remarks></remarks>
    Private Sub ApplyData(uiapp As UIApplication)
        Using ts As New Transaction(doc)
            ts.Start("名称修改")
            ' Only rows with a target name in Tag1 are processed, and rows whose type already has
            ' that name are skipped.
            For Each eItem In _treeListData
                If Not String.IsNullOrEmpty(eItem.Tag1) Then
                    Dim elm As Element = doc.GetElement(New ElementId(eItem.ID))
                    If elm IsNot Nothing AndAlso elm.IsValidObject Then
                        Dim elmType As ElementType = doc.GetElement(elm.GetTypeId())
                        If Not elmType.Name.Equals(eItem.Tag1) Then
                            ' Looks for an existing type of the same category with the requested
                            ' name. For example, Tag1 "KZ 400x400" reuses a type of that name if
                            ' one exists.
                            Dim msType = New FilteredElementCollector(doc) _
                                                .OfClass(GetType(ElementType)) _
                                                .OfCategory(elm.Category.Id.IntegerValue) _
                                                .ToElements()
                            Dim ms As Element = msType.FirstOrDefault(Function(s) s.Name.Equals(eItem.Tag1))

                            If ms Is Nothing Then
                                ' When no type has that name, the element's current type is copied
                                ' under the new name, and the transaction is committed and
                                ' restarted before the element is switched to the copy.
                                ms = elmType.Duplicate(eItem.Tag1)
                                ts.Commit()
                                ts.Start("名称修改")
                                elm.ChangeTypeId(ms.Id)
                            Else
                                elm.ChangeTypeId(ms.Id)
                            End If
                            ' The type is read again, so a row is moved only when the element
                            ' really carries the new type name.
                            elmType = doc.GetElement(elm.GetTypeId())
                            If eItem.ParentID = -2 AndAlso elmType.Name.Equals(eItem.Tag1) Then
                                ' The row moves from the unmodified root to the modified one, and
                                ' the element's red override in the view is cleared.
                                eItem.ParentID = -1
                                treeReport.RefreshDataSource()
                                If _elemViewSettingBll IsNot Nothing Then _elemViewSettingBll.Reset(elm.Id)
                            End If
                            ' The count labels are updated after each element is handled.
                            RefreshFormView()
                        End If
                    End If
                End If
            Next

            ' The updated list, including moved rows, is saved in the same transaction as the type
            ' changes.
            SaveData()

            ts.Commit()
        End Using
    End Sub

    Private Sub SaveData()
        Dim dsBll As New DataStorageBLL(doc)
        ' Both callers open a transaction before calling this, since it writes to the document's
        ' DataStorage fetched under key 0.
        Dim ds As DataStorage = dsBll.GetDataStorage(CStr(0))
        ds.Set(_treeListData)
    End Sub

    Private Sub ElementReplaceReportForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' No override was applied on load when nothing was under the unmodified root, so there is
        ' nothing to reset.
        If _elemViewSettingBll IsNot Nothing Then
            ExterEventHandler.Raise(Function(uiapp)
                                        Using ts As New Transaction(doc)
                                            ts.Start("reset")
                                            ' Resetting goes through ExterEventHandler in its own
                                            ' transaction, like ApplyData.
                                            _elemViewSettingBll.Reset()
                                            ts.Commit()
                                        End Using
                                    End Function)
        End If
    End Sub

    Private Sub rdoAll_CheckedChanged(sender As Object, e As EventArgs) Handles rdoAll.CheckedChanged
        NodeVisible(0)
    End Sub

    Private Sub rdoChanged_CheckedChanged(sender As Object, e As EventArgs) Handles rdoChanged.CheckedChanged
        NodeVisible(1)
    End Sub

    Private Sub rdoUnchanged_CheckedChanged(sender As Object, e As EventArgs) Handles rdoUnchanged.CheckedChanged
        NodeVisible(2)
    End Sub

    ''' <summary>
    ''' 设置根节点和子节点的显示状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NodeVisible(index As Int16)
        ' Index 0 shows all rows, 1 hides the unmodified root and its rows, and 2 shows only
        ' those. Only top-level nodes are tested, and their child rows take the parent's
        ' visibility through ChildNodesVisible.
        For Each node As TreeListNode In treeReport.Nodes
            Dim treeItem As TreeNodeItem = treeReport.GetDataRecordByNode(node)
            If index = 0 Then
                '全部
                node.Visible = True
                ChildNodesVisible(node, node.Visible)
            ElseIf index = 1 Then
                '已修改
                If treeItem.ParentID = -2 OrElse treeItem.ID = -2 Then
                    node.Visible = False
                Else
                    node.Visible = True
                End If
                ChildNodesVisible(node, node.Visible)
            ElseIf index = 2 Then
                '未修改
                If treeItem.ParentID = -2 OrElse treeItem.ID = -2 Then
                    node.Visible = True
                Else
                    node.Visible = False
                End If
                ChildNodesVisible(node, node.Visible)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 设置子节点的显示状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChildNodesVisible(node As TreeListNode, isVisiable As Boolean)
        ' Gives each direct child the visibility passed in.
        For Each sNode As TreeListNode In node.Nodes
            node = sNode
            node.Visible = isVisiable
        Next
    End Sub


    Private Sub treeReport_ShowingEditor(sender As Object, e As CancelEventArgs) Handles treeReport.ShowingEditor
        Dim node As TreeNodeItem = treeReport.GetDataRecordByNode(treeReport.FocusedNode)
        ' Root rows cannot be edited. For an element row, the dropdown is refilled with type names
        ' that suit that element before the editor opens.
        If node.ID = -1 OrElse node.ID = -2 Then
            e.Cancel = True
        Else
            Dim elem As Element = doc.GetElement(New ElementId(node.ID))
            If elem IsNot Nothing Then RefreshSymbolCombobox(elem)
        End If

    End Sub

    Private Sub treeReport_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles treeReport.ValidatingEditor
        If Not String.IsNullOrEmpty(e.Value.ToString) Then
            ' Only the Tag1 (new name) column is checked, and an empty value always passes.
            If treeReport.FocusedColumn.FieldName.Equals("Tag1") Then
                Dim node As TreeNodeItem = treeReport.GetDataRecordByNode(treeReport.FocusedNode)
                ' A name with any character outside the pattern is marked invalid and shown with
                ' the error text.
                If Not Regex.IsMatch(e.Value.ToString, _nameRegexStr) Then
                    Dim aa As MatchCollection = Regex.Matches(e.Value.ToString, _nameRegexStr)
                    e.Valid = False
                    e.ErrorText = "输入含不合规字符！"
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub btnMultiEdit_Click(sender As Object, e As EventArgs) Handles btnMultiEdit.Click
        ' The dialog is owned by this form; PreNameStr and ReplaceNameType are read only after it
        ' returns OK.
        Dim meForm As New MultiEditNameForm
        meForm.Owner = Me
        If meForm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim treeSelect As TreeListMultiSelection = treeReport.Selection
            For Each selNode As TreeListNode In treeReport.Selection
                If selNode.Level > 0 Then
                    Dim treeItem As TreeNodeItem = treeReport.GetDataRecordByNode(selNode)
                    ' With PreNameStr "KZ" and Tag "400x400", mode 0 gives "KZ 400x400" and mode 1
                    ' gives "KZ". Root rows (Level 0) are left alone.
                    If ReplaceNameType = 0 Then
                        treeItem.Tag1 = PreNameStr & " " & treeItem.Tag
                    ElseIf ReplaceNameType = 1 Then
                        treeItem.Tag1 = PreNameStr
                    End If
                End If
            Next
            treeReport.RefreshDataSource()
            ' Clicking the refresh button right away pushes the new names into the model through
            ' ApplyData.
            btnRefresh.PerformClick()
        End If
    End Sub
End Class
