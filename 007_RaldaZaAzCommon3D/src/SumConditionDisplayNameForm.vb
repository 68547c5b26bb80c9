' Lets the user edit, for each component type in the project, the display-name format used for its
' summaries. Load builds one tree node per component type found in the project's sum quantity
' items. Selecting a node fills two grids. One lists the properties that are not already sum
' conditions, which are inserted as [name]. The other lists the condition operands as property
' names, which are inserted as {name}. The text is written to SumConditionManager on LostFocus and
' on OK, so that property must be assigned before the form is shown, because the initial selection
' during Load already reads it.
Imports System.Text.RegularExpressions
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports DevExpress.XtraEditors.Repository
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.NetExtension.DataEx
''' <summary>
''' 汇总重命名
''' </summary>
Public Class SumConditionDisplayNameForm
    ''' <summary>
    ''' Supplies the component types for the tree. The constructor rejects Nothing, so Load can use
    ''' it without a check.
    ''' </summary>
    Private kindProject As AzData.KindProjectBase

    ''' <summary>
    ''' 汇总条件管理器
    ''' </summary>
    Public Property SumConditionManager As SumConditionManager

    Public Sub New(ByVal kindProject As KindProjectBase)
        ' The check runs before InitializeComponent, so a null project fails before any control is
        ' created.
        If kindProject Is Nothing Then
            Throw New Exception("构造函数KindProject不能为空")
        End If
        Me.kindProject = kindProject
        'This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 所选节点的类型
    ''' </summary>
    Public Property SelectNodeName As String

    ''' <summary>
    ''' 加载事件
    ''' </summary>
    Private Sub SumConditionDisplayNameForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The set removes duplicates, so each type gets one node. For example, items of types A, A
        ' and B give two nodes.
        Dim componentTypes As New HashSet(Of AzComponentType)
        For Each sumData As SumQuantityData In kindProject.SumQuantityItem.Item
            componentTypes.Add(sumData.ComponentType)
        Next
        '不包括阀门
        componentTypes.Remove(AzComponentType.未定义)
        ' A node's Name and Text are both the enum's ToString. The other handlers turn Name back
        ' into the type through ComponentMethod.GetComponentType.
        For Each componentType As AzComponentType In componentTypes
            Dim sumConditionData As SumConditionnData = kindProject.SumConditionManager.GetConditionData(componentType)
            tvwCondition.Nodes.Add(componentType.ToString(), componentType.ToString())
        Next
        ' Setting SelectedNode raises AfterSelect, which fills the grids. A node whose Name equals
        ' SelectNodeName wins; if none matches, including when SelectNodeName is Nothing, the
        ' first node is selected.
        If tvwCondition.Nodes.Count <> 0 Then
            For Each node As TreeNode In tvwCondition.Nodes
                If node.Name = SelectNodeName Then
                    tvwCondition.SelectedNode = node
                    Exit Sub
                End If
            Next
            tvwCondition.SelectedNode = tvwCondition.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' 添加汇总属性
    ''' </summary>
    Private Sub ribtSumConditionValue_Click(sender As Object, e As EventArgs) Handles ribtSumConditionValue.Click
        ' With the caret at 0 the token is appended at the end, not the start. For example, text
        ' "AB" plus property "长度" gives "AB{长度}" with the caret at 6. Otherwise it is inserted at
        ' the caret, and the caret moves past the token, whose length is the name length plus 2
        ' for the braces.
        Dim editQuantityItemData = rtbDisplayValue.Text
        Dim data As SumComditionProPerty = gvwSumConditionValue.GetFocusedRow()
        If data Is Nothing Then Exit Sub
        If rtbDisplayValue.SelectionStart = 0 Then
            editQuantityItemData = editQuantityItemData + "{" + data.SumComditionProPerty.ToString + "}"
            rtbDisplayValue.Text = editQuantityItemData
            rtbDisplayValue.Focus()
            rtbDisplayValue.SelectionStart = editQuantityItemData.Length
        Else
            editQuantityItemData = editQuantityItemData.Insert(rtbDisplayValue.SelectionStart, "{" + data.SumComditionProPerty.ToString + "}")
            ' The caret position is saved before Text is reassigned, because that assignment
            ' resets the selection.
            Dim curpos As Integer = rtbDisplayValue.SelectionStart
            rtbDisplayValue.Text = editQuantityItemData
            rtbDisplayValue.Focus()
            rtbDisplayValue.SelectionStart = curpos + (data.SumComditionProPerty.Length + 2)
        End If
    End Sub

    ''' <summary>
    ''' 添加属性
    ''' </summary>
    ''' <remarks>
    ''' "["+属性+"]"
    ''' </remarks>
    Private Sub ribeProperty_Click(sender As Object, e As EventArgs) Handles ribeProperty.Click
        ' Works the same way as the summary-value button, but uses square brackets and the
        ' ordinary property grid.
        Dim editQuantityItemData = rtbDisplayValue.Text
        Dim data As SumComditionProPerty = gvwProperty.GetFocusedRow()
        If data Is Nothing Then Exit Sub
        If rtbDisplayValue.SelectionStart = 0 Then
            editQuantityItemData = editQuantityItemData + "[" + data.SumComditionProPerty.ToString + "]"
            rtbDisplayValue.Text = editQuantityItemData
            rtbDisplayValue.Focus()
            rtbDisplayValue.SelectionStart = editQuantityItemData.Length
        Else
            editQuantityItemData = editQuantityItemData.Insert(rtbDisplayValue.SelectionStart, "[" + data.SumComditionProPerty.ToString + "]")
            Dim curpos As Integer = rtbDisplayValue.SelectionStart
            rtbDisplayValue.Text = editQuantityItemData
            rtbDisplayValue.Focus()
            rtbDisplayValue.SelectionStart = curpos + (data.SumComditionProPerty.Length + 2)
        End If
    End Sub

    ''' <summary>
    ''' Wraps one string so each grid can bind a single column through the SumComditionProPerty
    ''' property.
    ''' </summary>
    Private Class SumComditionProPerty
        Public _sumComditionProPerty As String

        ''' <summary>
        ''' 属性
        ''' </summary>
        Public Property SumComditionProPerty As String
            Get
                Return _sumComditionProPerty
            End Get
            Set(value As String)
                _sumComditionProPerty = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' 构件名变化处理
    ''' </summary>
    Private Sub tvwCondition_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwCondition.AfterSelect
        ' The text and both grids are cleared before the early returns, so nothing from the
        ' previous type stays visible when the new type has no properties.
        rtbDisplayValue.Text = ""
        gcProperty.DataSource = Nothing
        gcSumCondition.DataSource = Nothing

        If tvwCondition.SelectedNode Is Nothing Then Return
        Dim componentTypeName = tvwCondition.SelectedNode.Name
        Dim componentType As AzComponentType = ComponentMethod.GetComponentType(componentTypeName)
        ' The property names come from a newly created component of the selected type. Only the
        ' dictionary keys are used, as display names.
        Dim propertyList As Dictionary(Of String, String) = ComponentMethod.CreateComponent(componentType).GetComponentProperty()
        If propertyList Is Nothing Then Return
        Dim availableProperties As New List(Of SumComditionProPerty)
        Dim vReturn As New List(Of SumComditionProPerty)
        Dim sumConditionData As SumConditionnData = Me.SumConditionManager.GetConditionData(componentType)
        For Each property_ In propertyList
            ' With no condition data every property is offered. Otherwise a property is dropped
            ' when its abbreviation is in ExcludeProperties or when it is already the left operand
            ' of a condition.
            If sumConditionData Is Nothing Then
                Dim newProperty As New SumComditionProPerty() With {
                    .SumComditionProPerty = property_.Key
                }
                availableProperties.Add(newProperty)
                Continue For
            End If
            '过滤掉主键属性
            If sumConditionData.ExcludeProperties.Contains(BaseConfig.GetAbbreviationByPropertyName(property_.Key)) Then Continue For
            Dim result As Boolean = False
            ' Each operand abbreviation is turned into a property name and compared with the key,
            ' a linear scan for each property.
            For Each le As LogicExpression In sumConditionData.Item
                Dim operandName As String = BaseConfig.GetPropertyNameByAbbreviation(le.LeftOperand)
                If operandName = property_.Key Then
                    result = True
                    Exit For
                End If
            Next
            If Not result Then
                Dim newProperty As New SumComditionProPerty() With {
                    .SumComditionProPerty = property_.Key
                }
                availableProperties.Add(newProperty)
            End If
        Next
        gcProperty.DataSource = availableProperties
        If Not sumConditionData Is Nothing Then
            ' Loads any saved format, replacing the text that was cleared above.
            Me.rtbDisplayValue.Text = sumConditionData.DisplayNameFormat
            ' A set is used because several expressions can share the same left operand, which
            ' would otherwise appear twice in the grid.
            Dim sumConditions As New HashSet(Of String)
            For Each item As LogicExpression In sumConditionData.Item
                '有可能重复
                sumConditions.Add(item.LeftOperand)
            Next
            For Each sumCondition As String In sumConditions
                ' Each run of ASCII letters that maps to a property name is replaced by that name,
                ' at its own position. Runs with no mapping stay as written.
                Dim chinese As String = String.Format(New AzFormat.AbbreviationPropertyNameFormat(), "{0}", sumCondition)

                Dim [proPerty] As New SumComditionProPerty()
                [proPerty].SumComditionProPerty = chinese
                vReturn.Add([proPerty])
            Next
            Me.gcSumCondition.DataSource = vReturn
        End If
    End Sub

    ''' <summary>
    ''' 显示名称失去焦点时保存修改内容
    ''' </summary>
    Private Sub rtbDisplayValue_LostFocus(sender As Object, e As EventArgs) Handles rtbDisplayValue.LostFocus
        ' Saves into the manager for the selected node. Empty text removes the format. Otherwise
        ' the format is added, and any exception from the manager is shown as a message while the
        ' dialog stays open.
        If tvwCondition.SelectedNode Is Nothing Then Exit Sub
        Dim componentTypeName = tvwCondition.SelectedNode.Name
        Dim componentType As AzComponentType = ComponentMethod.GetComponentType(componentTypeName)
        If rtbDisplayValue.Text.Length = 0 Then
            Me.SumConditionManager.RemoveDisplayFormat(componentType)
        Else
            Try
                Me.SumConditionManager.AddDisplayNameFormate(componentType, rtbDisplayValue.Text)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 保存数据
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' DialogResult is set first, so the dialog closes even when there is no selection or no
        ' condition data. Unlike LostFocus, this save is skipped when the type has no condition
        ' data.
        Me.DialogResult = DialogResult.OK
        If tvwCondition.SelectedNode Is Nothing Then Exit Sub
        Dim componentTypeName = tvwCondition.SelectedNode.Name
        Dim componentType As AzComponentType = ComponentMethod.GetComponentType(componentTypeName)
        Dim sumConditionData As SumConditionnData = Me.SumConditionManager.GetConditionData(componentType)
        If sumConditionData Is Nothing Then Exit Sub
        If rtbDisplayValue.Text.Length = 0 Then
            Me.SumConditionManager.RemoveDisplayFormat(componentType)
        Else
            Try
                Me.SumConditionManager.AddDisplayNameFormate(componentType, rtbDisplayValue.Text)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 取消
    ''' </summary>
    Private Sub btnCannel_Click(sender As Object, e As EventArgs) Handles btnCannel.Click
        ' Only the result is set; changes already written to the manager by LostFocus are not
        ' rolled back here.
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
