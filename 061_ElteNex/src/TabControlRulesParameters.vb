' Hosts a tabbed DevExpress control with three grids (calculation rules, calculation parameters
' and project output), each bound to a list passed in through its DataSource property, so grid
' edits change the caller's model objects. A rule's ChangeValue is edited through a dual list box:
' InitDMSListBox fills it from the focused rule, and the box's size-change event writes the chosen
' items back. Parameter cells are checked by regex, coloured when empty or changed, and given
' combo editors that depend on the row. Project output buttons only raise events, so the host does
' the adding, deleting, clearing, restoring and importing. The CalcuItem editor and description
' lookup read the rules grid, so RulesDataSource is expected to be set before project output rows
' are edited.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports RaldaZa.Az3D.Base
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Public Class TabControlRulesParameters

    <Description("选项卡改变事件")>
    Public Event TabChangeEvent(sender As Object, e As EventArgs)

    <Description("项目输出增加事件")>
    Public Event ProjectOutputAddEvent(sender As Object, e As EventArgs)

    <Description("项目输出删除事件")>
    Public Event ProjectOutputDeleteEvent(sender As Object, e As EventArgs, selectOjb As Object)


    <Description("项目输出清除事件")>
    Public Event ProjectOutputClearEvent(sender As Object, e As EventArgs)

    <Description("项目输出恢复当前事件")>
    Public Event ProjectOutputRestoreCurrentEvent(sender As Object, e As EventArgs)

    <Description("项目输出恢复全部事件")>
    Public Event ProjectOutputRestoreAllEvent(sender As Object, e As EventArgs)

    <Description("项目输出导入项目事件")>
    Public Event ProjectOutputImputEvent(sender As Object, e As EventArgs)

    <Description("项目输出调用事件")>
    Public Event ProjectOutputReplaceEvent(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Caption of the selected tab, set on Load and on every tab change; RestoreTheCurrent compares
    ''' the live caption rather than this cache.
    ''' </summary>
    Private _tabText As String
    Public ReadOnly Property TabText() As String
        Get
            Return _tabText
        End Get
    End Property

    Private _rulseTreeList As List(Of TreeNode)
    Public ReadOnly Property RulseTreeList() As List(Of TreeNode)
        Get
            Return _rulseTreeList
        End Get
    End Property

    Private _parametersTreeList As List(Of TreeNode)
    Public ReadOnly Property ParametersTreeList() As List(Of TreeNode)
        Get
            Return _parametersTreeList
        End Get
    End Property

    Private _calculationParametersData As List(Of CalculationParametersModel)
    <Description("计算参数对象数据")>
    <DisplayName("计算参数对象数据")>
    <Browsable(False)>
    Public Property CalculationParametersDataSource() As List(Of CalculationParametersModel)
        Get
            Return _calculationParametersData
        End Get
        Set(ByVal value As List(Of CalculationParametersModel))
            ' The grid binds to this same list instance, so cell edits write straight into the
            ' caller's CalculationParametersModel objects.
            _calculationParametersData = value
            grdContParametes.DataSource = _calculationParametersData
        End Set
    End Property


    Private _rulesData As List(Of CalcuRulesModel)
    <DisplayName("计算规则对象数据")>
    <Description("计算规则对象数据")>
    <Browsable(False)>
    Public Property RulesDataSource() As List(Of CalcuRulesModel)
        Get
            Return _rulesData
        End Get
        Set(ByVal value As List(Of CalcuRulesModel))
            _rulesData = value
            grdContRules.DataSource = _rulesData
            ' Reloads the dual list box for whatever row the newly bound grid focuses; if no row
            ' is focused the box keeps its previous contents.
            InitDMSListBox()
        End Set
    End Property

    Private _projectOutputData As List(Of CalculationProjectOutputModel)
    <Description("项目输出对象数据")>
    <DisplayName("项目输出对象数据")>
    <Browsable(False)>
    Public Property ProjectOutputDataSource() As List(Of CalculationProjectOutputModel)
        Get
            Return _projectOutputData
        End Get
        Set(ByVal value As List(Of CalculationProjectOutputModel))
            _projectOutputData = value

            '这是获取类型集合
            If RulesDataSource IsNot Nothing Then
                '导入时因为选择的类型改变可能导致导入过来的数据和规则冲突
                For Each outputModel As CalculationProjectOutputModel In _projectOutputData
                    ' Output rows with no CalcuItem have no rule to match and are skipped.
                    If String.IsNullOrEmpty(outputModel.CalcuItem) Then
                        Continue For
                    Else
                        ' A rule matches only when all three agree: specialty name, CptName, and
                        ' the rule's CalcuItem text equals the row's CalcuItem string.
                        Dim rulesModel As CalcuRulesModel = RulesDataSource.FirstOrDefault(Function(x)
                                                                                               Return x.SpecialtyData.Name = outputModel.SpecialtyData.Name AndAlso x.CptName = outputModel.CptName AndAlso x.CalcuItem.ToString() = outputModel.CalcuItem
                                                                                           End Function)
                    End If
                Next
            End If

            grdProjectOutput.DataSource = _projectOutputData
            ' The label shows the first row's description because the grid focuses that row after
            ' binding; with an empty list the label keeps its old text.
            If _projectOutputData IsNot Nothing AndAlso _projectOutputData.Count > 0 Then
                lbTxt.Text = _projectOutputData(0).Description
            End If

        End Set
    End Property

    ''' <summary>
    ''' Builds a two-level forest: one root per distinct specialty name, each with its distinct
    ''' CptNames as children. Example: rows (A,Pipe), (A,Duct), (B,Pipe), (A,Pipe) give A[Pipe,
    ''' Duct] and B[Pipe]. Null or empty input returns Nothing, not an empty list.
    ''' </summary>
    Private Function RulesTree(ByVal list As List(Of CalcuRulesModel)) As List(Of TreeNode)
        If list Is Nothing OrElse list.Count = 0 Then Return Nothing
        Dim T_TreeNodeList As New List(Of TreeNode)

        For Each specialtyName As String In (From x As CalcuRulesModel In list Select x.SpecialtyData.Name).Distinct()
            Dim specialtyNode As TreeNode = New TreeNode(specialtyName)
            T_TreeNodeList.Add(specialtyNode)
            For Each CptName As String In (From x In list Where x.SpecialtyData.Name = specialtyName Select cptValue = x.CptName).Distinct()
                specialtyNode.Nodes.Add(CptName) ' 添加枝节点
            Next
        Next

        Return T_TreeNodeList
    End Function

    ''' <summary>
    ''' Builds a three-level forest: specialty, then CptName, then the distinct non-empty
    ''' AttributeValues for that pair. Roots come from Distinct over the SpecialtyData objects
    ''' themselves, while children are matched by name, so two SpecialtyItem values that differ but
    ''' share a name each get a root with the same children.
    ''' </summary>
    Private Function ParametersTree(ByVal list As List(Of CalculationParametersModel)) As List(Of TreeNode)

        If list Is Nothing OrElse list.Count = 0 Then Return Nothing
        Dim T_TreeNodeList As New List(Of TreeNode)

        For Each specialty As SpecialtyItem In (From x As CalculationParametersModel In list Select x.SpecialtyData).Distinct()
            Dim specialtyTreeNode As TreeNode = New TreeNode(specialty.Name)
            T_TreeNodeList.Add(specialtyTreeNode)
            For Each CptName As String In (From x In list Where x.SpecialtyData.Name = specialty.Name Select cptValue = x.CptName).Distinct()
                '构建构件部分树
                Dim cptNameTreeNode As TreeNode = specialtyTreeNode.Nodes.Add(CptName) ' 添加枝节点
                For Each attributeValue As String In (From x In list Where x.SpecialtyData.Name = specialty.Name And x.CptName = CptName And Not String.IsNullOrEmpty(x.AttributeValue) Select attrValue = x.AttributeValue).Distinct()
                    ' 添加枝节点
                    cptNameTreeNode.Nodes.Add(attributeValue)
                Next
            Next
        Next

        Return T_TreeNodeList
    End Function

    '选择树,初始化右侧listbox
    Private Sub grvRules_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles grvRules.FocusedRowChanged
        ' Negative handles mean no data row is focused (for example nothing selected, or a group
        ' row), so the list box is left as is.
        If e.FocusedRowHandle < 0 Then
            Return
        End If
        InitDMSListBox()
    End Sub

    ''' <summary>
    ''' Splits the focused rule's ChangeValue on "、" into the selected side; the selectable side is
    ''' every IncreaseAndDecreaseList entry whose text is not already selected. Example: ChangeValue
    ''' "a、b" with list [a, b, c] gives selected [a, b] and selectable [c]. Empty ChangeValue puts
    ''' every entry on the selectable side.
    ''' </summary>
    Private Sub InitDMSListBox()
        Dim reValue As New List(Of String)
        Dim rulesModel As CalcuRulesModel = grvRules.GetFocusedRow()
        If rulesModel Is Nothing Then Exit Sub

        If Not String.IsNullOrEmpty(rulesModel.ChangeValue) Then
            reValue = rulesModel.ChangeValue.Split("、").ToList()
        Else
            reValue = New List(Of String)
        End If

        Dim listSelect As List(Of String) = rulesModel.ToIncreaseAndDecreaseStringList(rulesModel.IncreaseAndDecreaseList.Where(Function(x) reValue.Contains(x.ToString()) = False).ToList())

        dmsListBox.ListSelectable = listSelect
        dmsListBox.ListSelected = reValue
    End Sub

    '值改变赋值到rulesmodel changevalue
    Private Sub DoubleMoveSelectionListbox_ListBoxSizeChangeEvent(sender As Object, e As EventArgs) Handles dmsListBox.ListBoxSizeChangeEvent
        Dim focusModel As CalcuRulesModel = grvRules.GetFocusedRow()
        If focusModel Is Nothing Then Exit Sub
        ' ToSortChangeValue gets the selected items joined with ","; its result, not the raw join,
        ' becomes the rule's ChangeValue.
        focusModel.ChangeValue = focusModel.ToSortChangeValue(dmsListBox.ListSelectedToJoinString, ",")
        ' The refresh reruns RowCellStyle so the purple highlight follows the new value at once.
        grvRules.RefreshData()
    End Sub

    '颜色显示
    Private Sub grvRules_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles grvRules.RowCellStyle
        ' Only the ChangeValue cell is coloured, and only when the rule's IsUpdateChangeValue
        ' reports a change.
        If e.Column.FieldName = "ChangeValue" Then
            Dim currentRowDataRow As DataRow = grvRules.GetDataRow(e.RowHandle)
            Dim rulesModel As CalcuRulesModel = grvRules.GetRow(e.RowHandle)
            If rulesModel Is Nothing Then
                Exit Sub
            End If

            If rulesModel.IsUpdateChangeValue() Then
                '颜色
                e.Appearance.BackColor = Color.MediumPurple '紫色
            End If

        End If
    End Sub

    '颜色显示
    Private Sub grvParameters_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles grvParameters.RowCellStyle
        Dim currentRowDataRow As DataRow = grvParameters.GetDataRow(e.RowHandle)
        Dim calculationModel As CalculationParametersModel = grvParameters.GetRow(e.RowHandle)
        If calculationModel Is Nothing Then
            Exit Sub
        End If
        ' Empty alias, size or rules attribute cells turn grey; ChangeValue turns purple when it
        ' differs from OriginalValue after trimming and ignoring case, so "12 " against "12" or
        ' "abc" against "ABC" stays uncoloured.
        Select Case e.Column.FieldName
            Case "AliasAttributeValue"
                If String.IsNullOrEmpty(calculationModel.AliasAttributeValue) Then
                    e.Appearance.BackColor = Color.FromArgb(166, 166, 166) '灰色
                End If
            Case "Size"
                If String.IsNullOrEmpty(calculationModel.Size) Then
                    e.Appearance.BackColor = Color.FromArgb(166, 166, 166) '灰色
                End If
            Case "RulesAttributeValue"
                If String.IsNullOrEmpty(calculationModel.RulesAttributeValue) Then
                    e.Appearance.BackColor = Color.FromArgb(166, 166, 166) '灰色
                End If
            Case "ChangeValue" '修改颜色
                If calculationModel.OriginalValue.Trim().ToUpper() <> calculationModel.ChangeValue.Trim().ToUpper() Then
                    e.Appearance.BackColor = Color.MediumPurple '紫色
                End If

        End Select

    End Sub

    'grid控件符不符合格式要求
    Private Sub grvParameters_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles grvParameters.ValidatingEditor
        Dim view As ColumnView = CType(sender, ColumnView)
        Dim column As GridColumn = view.FocusedColumn
        ' Only ChangeValue edits are checked; setting e.Valid to False makes the grid raise
        ' InvalidValueException, handled below.
        Select Case column.FieldName
            Case "ChangeValue"
                Dim changeStr As String = e.Value.ToString()
                If String.IsNullOrEmpty(changeStr) Then
                    e.Valid = False '编辑的值不符合要求,不直接赋值
                    Exit Sub
                End If
                Dim focusModel As CalculationParametersModel = grvParameters.GetRow(view.FocusedRowHandle)
                If focusModel Is Nothing Then
                    Exit Sub
                End If
                ' Accepts an optional minus and a decimal number: "12", "-3.5", "4." and ".5"
                ' pass, while "+2", "1e3" and "1.2.3" fail.
                Dim rpt As String = "^[-]?\d+[.]?\d*$|^[-]?\.\d+$" '默认查找的式数字
                If focusModel.RulesClassificationName = "分支选择" Then 'changeStr="分支增减设置||侧出口宽度查找"，改变分支的值
                    ' This pattern has no anchors, so any text containing the literal prefix, one
                    ' or more CJK ideographs and the ending passes, even with extra characters
                    ' around it.
                    rpt = "分支增减设置\|\|[\u4E00-\u9FA5]+查找"
                End If
                Dim regex As New Regex(rpt)
                e.Valid = regex.IsMatch(changeStr)
        End Select
    End Sub

    '报错提示
    Private Sub grvParameters_InvalidValueException(sender As Object, e As DevExpress.XtraEditors.Controls.InvalidValueExceptionEventArgs) Handles grvParameters.InvalidValueException
        Dim view As ColumnView = CType(sender, ColumnView)
        If view Is Nothing Then Exit Sub
        ' Shows the error dialog with this caption and text, then HideEditor closes the editor
        ' without saving, so the cell keeps its previous value.
        e.ExceptionMode = DevExpress.XtraEditors.Controls.ExceptionMode.DisplayError
        e.WindowCaption = "错误"
        e.ErrorText = "不符合要求"
        view.HideEditor()
    End Sub

    ''' <summary>
    ''' For the host to call after it changes rule or parameter models outside the grids, so values
    ''' and highlight colours repaint.
    ''' </summary>
    Public Sub RefreshData()
        grvRules.RefreshData()
        grvParameters.RefreshData()
    End Sub

    ''' <summary>
    ''' The list reset depends on the live tab caption: "计算规则" resets every rule, and any other tab
    ''' resets every parameter. ChangeValue is copied back from OriginalValue, which clears the
    ''' purple highlight after the refresh, and the list box is reloaded for the focused rule.
    ''' </summary>
    Public Sub RestoreTheCurrent()
        '恢复当前
        If tabRulseParameter.SelectedTab.Text = "计算规则" Then
            For Each calcuRulesModel As CalcuRulesModel In _rulesData
                calcuRulesModel.ChangeValue = calcuRulesModel.OriginalValue
            Next
        Else
            For Each calculationParametersModel As CalculationParametersModel In _calculationParametersData
                calculationParametersModel.ChangeValue = calculationParametersModel.OriginalValue
            Next
        End If
        RefreshData()
        InitDMSListBox()
    End Sub
    Private Sub tabRulseParameter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabRulseParameter.SelectedIndexChanged
        ' The cache is updated before the event is raised so handlers read the new TabText.
        _tabText = tabRulseParameter.SelectedTab.Text
        RaiseEvent TabChangeEvent(sender, e)
    End Sub

    Private Sub TabControlRulesParameters_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Sets the cached caption on load so TabText is valid before the first tab change.
        _tabText = tabRulseParameter.SelectedTab.Text
        dmsListBox.ListBoxSelectableColor = Color.Red
    End Sub

    '动态创建repositoryEditor
    Private Sub grvParameters_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles grvParameters.CustomRowCellEdit
        ' Only ChangeValue cells on rows with CptName "连接件" and classification "分支选择" get a
        ' per-row combo; other rows keep the column's own editor.
        If e.Column.FieldName = "ChangeValue" Then
            Dim calParametersModel As CalculationParametersModel = grvParameters.GetRow(e.RowHandle)
            If calParametersModel Is Nothing Then
                Exit Sub
            End If
            '增扩管末端信息
            If calParametersModel.CptName = "连接件" AndAlso calParametersModel.RulesClassificationName = "分支选择" Then
                Select Case calParametersModel.RulesAttributeValue
                    Case "主风管末端载入", "软接头", "帆布接头"
                        ' The combo repository items are shared by all rows, so their items are
                        ' cleared and refilled on every call to match the current row.
                        RepositoryItemComboBox1.Items.Clear()
                        RepositoryItemComboBox1.Items.Add(DuctAccessoriesComputeMode.与主风管同宽扩管)
                        RepositoryItemComboBox1.Items.Add(DuctAccessoriesComputeMode.软接头)
                        RepositoryItemComboBox1.Items.Add(DuctAccessoriesComputeMode.帆布接头)

                        ' DisableTextEditor limits the cell to the listed choices, with no free
                        ' typing.
                        Me.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

                        e.RepositoryItem = RepositoryItemComboBox1
                    Case "侧风管末端载入"
                        RepositoryItemComboBox2.Items.Clear()
                        RepositoryItemComboBox2.Items.Add(DuctAccessoriesComputeMode.与主风管同宽扩管)
                        RepositoryItemComboBox2.Items.Add(DuctAccessoriesComputeMode.侧风管扩管)
                        Me.RepositoryItemComboBox2.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        e.RepositoryItem = RepositoryItemComboBox2

                    Case Else
                        ' Other attribute values on these rows get no per-cell combo.
                        e.RepositoryItem = Nothing
                End Select

            End If
        End If
    End Sub


    Private Sub grvProjectOutput_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles grvProjectOutput.CustomRowCellEdit
        If e.Column.FieldName = "CalcuItem" Then
            Dim outputModel As CalculationProjectOutputModel = grvProjectOutput.GetRow(e.RowHandle)
            If outputModel Is Nothing Then Exit Sub
            ' The CalcuItem choices are every rule's CalcuItem in grid order, with duplicates
            ' kept; if the rules grid has no data the method exits before assigning the combo.
            Dim rulesList As List(Of CalcuRulesModel) = grvRules.DataSource

            ricmbCalcuItem.Items.Clear()
            ricmbCalcuItem.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            If rulesList Is Nothing Then Exit Sub
            For Each rulesModel As CalcuRulesModel In rulesList
                ricmbCalcuItem.Items.Add(rulesModel.CalcuItem)
            Next
            e.RepositoryItem = ricmbCalcuItem
        ElseIf e.Column.FieldName = "DW" Then
            ' The DW column always offers the same five fixed unit strings.
            ricmbDW.Items.Clear()
            ricmbDW.Items.Add("立方米/吨")
            ricmbDW.Items.Add("平方米/吨")
            ricmbDW.Items.Add("米/吨")
            ricmbDW.Items.Add("千克/吨")
            ricmbDW.Items.Add("吨")
            e.RepositoryItem = ricmbDW
        End If
    End Sub

    '这里有问题,选择恢复以后，丢失值，需要重新赋值一下
    Private Sub ricmbCalcuItem_ParseEditValue(sender As Object, e As ConvertEditValueEventArgs) Handles ricmbCalcuItem.ParseEditValue
        ' When a CalcuItem is picked, the row's Description becomes the matching rule's
        ' ChangeValue, shown in the label and its tooltip; if several rules share the text, the
        ' last one wins.
        Dim outputModel As CalculationProjectOutputModel = grvProjectOutput.GetFocusedRow
        If outputModel Is Nothing Then Exit Sub
        '选择特殊项，恢复时描述丢失
        If Not String.IsNullOrEmpty(e.Value) Then
            Dim rulesList As List(Of CalcuRulesModel) = grvRules.DataSource
            For Each rulesModel As CalcuRulesModel In rulesList
                If rulesModel.CalcuItem.ToString() = e.Value.ToString() Then
                    outputModel.Description = rulesModel.ChangeValue
                    lbTxt.Text = outputModel.Description
                    ToolTip1.SetToolTip(lbTxt, lbTxt.Text)
                End If
            Next
        Else
            ' Clearing the choice empties Description but leaves the label text as it was.
            outputModel.Description = String.Empty
        End If
    End Sub

    '增加按钮
    Private Sub btnProjectOutputAdd_Click(sender As Object, e As EventArgs) Handles btnProjectOutputAdd.Click
        RaiseEvent ProjectOutputAddEvent(sender, e)
    End Sub

    '删除按钮
    Private Sub btnProjectOutputDelete_Click(sender As Object, e As EventArgs) Handles btnProjectOutputDelete.Click
        ' Handles of -1 or lower mean no data row; the refresh runs after every handler returns,
        ' because RaiseEvent calls handlers synchronously.
        If grvProjectOutput.FocusedRowHandle > -1 Then
            Dim selectModel As CalculationProjectOutputModel = grvProjectOutput.GetRow(grvProjectOutput.FocusedRowHandle)
            RaiseEvent ProjectOutputDeleteEvent(sender, e, selectModel)
            grvProjectOutput.RefreshData()
        End If
    End Sub

    '清除按钮
    Private Sub btnProjectOutputClear_Click(sender As Object, e As EventArgs) Handles btnProjectOutputClear.Click
        ' The host clears the bound list in its handler; the refresh then repaints the now-changed
        ' rows.
        RaiseEvent ProjectOutputClearEvent(sender, e)
        grvProjectOutput.RefreshData()
    End Sub

    '恢复当前
    Private Sub sbtnRestoreCurrent_Click(sender As Object, e As EventArgs) Handles sbtnRestoreCurrent.Click
        ' Nothing is refreshed here, so any visible change depends on the handler rebinding
        ' ProjectOutputDataSource or refreshing.
        RaiseEvent ProjectOutputRestoreCurrentEvent(sender, e)
    End Sub

    '恢复全部
    Private Sub sbtnRestoreAll_Click(sender As Object, e As EventArgs) Handles sbtnRestoreAll.Click
        RaiseEvent ProjectOutputRestoreAllEvent(sender, e)
    End Sub

    '导入项目
    Private Sub sbtnImput_Click(sender As Object, e As EventArgs) Handles sbtnImput.Click
        RaiseEvent ProjectOutputImputEvent(sender, e)
    End Sub

    '调用
    Private Sub btnReplace_Click(sender As Object, e As EventArgs) Handles btnReplace.Click
        RaiseEvent ProjectOutputReplaceEvent(sender, e)
    End Sub

    '文字显示
    Private Sub grvProjectOutput_FocusedRowChanged(sender As Object, e As RowCellClickEventArgs) Handles grvProjectOutput.RowCellClick
        Dim outputModel As CalculationProjectOutputModel = grvProjectOutput.GetFocusedRow

        If outputModel IsNot Nothing Then
            lbTxt.Text = outputModel.Description
        End If
    End Sub

    Private Sub grvRules_CustomRowCellEdit(sender As Object, e As CustomRowCellEditEventArgs) Handles grvRules.CustomRowCellEdit

    End Sub
End Class
