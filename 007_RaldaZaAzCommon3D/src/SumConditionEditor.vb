' Edits summary conditions per component type on a working deep copy of a project's
' SumConditionManager; the project's own manager is written to only in SaveConditonData. Assigning
' KindProject builds one tree node per component type found among the project's summed quantities,
' clones the manager and selects the first node. AfterSelect then redraws the grid, the
' display-name box and the property combo, and choosing a property fills the operator and value
' combos. The add, delete, default-template and custom-operand handlers change the working copy,
' and each redraws the grid through RefreshTableData.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.NetExtension
Imports RaldaZa.NetExtension.DataEx
Imports System.Text.RegularExpressions
Imports RaldaZa.AzCommon3D.AzData

Public Class SumConditionEditor

    ''' <summary>
    ''' Backing field for KindProject; a Nothing assignment leaves it holding its previous value.
    ''' </summary>
    Private _kindProject As KindProjectBase

    Public Property KindProject As KindProjectBase
        Get
            Return _kindProject
        End Get
        Set(value As KindProjectBase)
            ' On Nothing, both buttons are disabled and the method returns before any tree nodes
            ' or clone are built.
            If value Is Nothing Then
                btnAddCondition.Enabled = False
                btnDefault.Enabled = False
                Return
            End If
            btnAddCondition.Enabled = True
            btnDefault.Enabled = True

            '添加汇总量行头 
            _kindProject = value
            ' A HashSet collapses the many summed-quantity records of one type into a single
            ' entry, so each component type gets exactly one tree node.
            Dim sumComponentTypes As New HashSet(Of AzComponentType)
            '获取所有汇总量数据种类
            For Each kv In KindProject.SumQuantityItem.Item
                sumComponentTypes.Add(kv.ComponentType)
            Next


            ' The undefined type gets no node; if it was the only type present, the set becomes
            ' empty and adding conditions stays disabled.
            sumComponentTypes.Remove(AzComponentType.未定义)
            If sumComponentTypes.Count = 0 Then
                btnAddCondition.Enabled = False
                btnDefault.Enabled = False
            End If
            For Each item In sumComponentTypes
                Dim data = KindProject.SumConditionManager.GetConditionData(item)
                ' Node key and text are both the type's ToString, which is why later handlers can
                ' pass either Name or Text to ComponentMethod.GetComponentType.
                tvwCondition.Nodes.Add(item.ToString(), item.ToString())
            Next

            ' The clone must exist before the first node is selected, because selecting it raises
            ' AfterSelect, which reads _sumConditionManager.
            _sumConditionManager = KindProject.SumConditionManager.DeepClone

            If tvwCondition.Nodes.Count <> 0 Then
                tvwCondition.SelectedNode = tvwCondition.Nodes(0)

            End If

        End Set
    End Property


    ''' <summary>
    ''' VB names are case-insensitive, so _sumConditionManager used throughout is this property's
    ''' backing field: the working clone and SumConditionManager are the same object.
    ''' </summary>
    Public Property SumConditionManager As SumConditionManager = New SumConditionManager

    ''' <summary>
    ''' Numeric built-in properties of the selected node's type, rebuilt on each AfterSelect and
    ''' offered to the custom-operand form as operands.
    ''' </summary>
    Private hashNumProperty As New HashSet(Of String)

    Private Sub btnAddCondition_Click(sender As Object, e As EventArgs) Handles btnAddCondition.Click

        '添加条件检查

        If cbeConditionValue.SelectedItem Is Nothing OrElse cbeConditionValue.SelectedItem.ToString() = "" Then
            MessageBox.Show(Me, "汇总条件值不能为空，请重新设置！", "汇总条件", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cbeConditionValue.Focus()

            Return
        End If


        Try

            ' Needs a selected node; a missing node throws here and ends in the catch's message
            ' box.
            Dim componentType = ComponentMethod.GetComponentType(tvwCondition.SelectedNode.Name)

            Dim ConditonLeft As String
            ConditonLeft = ""
            ' Operands remembered for the node are treated as expressions: each property name
            ' matched by the regex is swapped for its abbreviation, e.g. an expression holding two
            ' property names becomes the same text with both names abbreviated.
            If dicCustomLeftOperand.ContainsKey(tvwCondition.SelectedNode.Name) Then
                If dicCustomLeftOperand(tvwCondition.SelectedNode.Name).Contains(cbeComponentProperty.Text) Then
                    '自定义左操作数
                    ConditonLeft = cbeComponentProperty.Text
                    Dim matches = AzRegex.RgxPropertyName.Matches(ConditonLeft)
                    For i = 0 To matches.Count - 1 Step +1
                        Dim Key = BaseData.BaseConfig.GetAbbreviationByPropertyName(matches(i).Value)
                        ConditonLeft = ConditonLeft.Replace(matches(i).Value, Key)

                    Next

                Else
                    ' Plain properties are stored by their abbreviation, not their display name.
                    ConditonLeft = BaseData.BaseConfig.GetAbbreviationByPropertyName(cbeComponentProperty.Text)

                End If
            Else
                ConditonLeft = BaseData.BaseConfig.GetAbbreviationByPropertyName(cbeComponentProperty.Text)

            End If

            Dim LogicOperatorTypeData As LogicOperatorType
            '若汇总条件中已包含该属性，则不能添加，只能删除后再添加

            Dim Data = _sumConditionManager.GetConditionData(componentType)
            ' Exclusion is checked against the display text, the same form AddExcludeProperty
            ' stores, so the two comparisons stay consistent.
            If Data IsNot Nothing Then
                If Data.ExcludeProperties.Contains(cbeComponentProperty.Text) Then
                    MessageBox.Show(Me, "该属性已设置为不参与汇总，如需重新设置汇总条件，请删除原条件行再进行设置！", "汇总条件", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Return
                End If
            End If

            ' For built-in properties, index 0 of the value combo is the "不参与汇总" entry added in
            ' the property handler, so choosing it records an exclusion instead of an expression.
            If cbeConditionValue.SelectedIndex = 0 OrElse cbeConditionValue.Text.Contains("不参与汇总") Then
                _sumConditionManager.AddExcludeProperty(componentType, cbeComponentProperty.Text)

                RefreshTableData(tvwCondition.SelectedNode)
                Return

            Else
                ' Reverse lookup of the operator text; if no key matches, LogicOperatorTypeData
                ' keeps the enum's default value.
                For Each kv In dicStringToLogicOperatorType
                    If kv.Key <> cbeLogicExpression.Text Then
                        Continue For
                    End If
                    LogicOperatorTypeData = kv.Value

                Next
                Dim LogicExpressionData = New LogicExpression(ConditonLeft, LogicOperatorTypeData, cbeConditionValue.Text)
                '检查数据
                If Not IsAllowInsertData(LogicExpressionData) Then
                    MessageBox.Show(Me, "添加失败，原因: 条件值不是数值类型!", "汇总条件", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cbeConditionValue.Focus()
                    Return
                End If

                ' With no existing data for this type, the manager creates the entry; otherwise
                ' the expression is appended to the existing entry.
                If Data Is Nothing Then
                    _sumConditionManager.AddCondition(componentType, LogicExpressionData)

                Else
                    Data.AddCondition(LogicExpressionData)

                End If
                RefreshTableData(tvwCondition.SelectedNode)
                Return

            End If

        Catch ex As Exception
            MessageBox.Show(Me, "添加失败，原因:" & ex.Message & "!", "汇总条件", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try


    End Sub

    Private Sub btnCustom_Click(sender As Object, e As EventArgs) Handles btnCustom.Click

        If tvwCondition.SelectedNode Is Nothing Then Return
        Dim type = ComponentMethod.GetComponentType(tvwCondition.SelectedNode.Name)
        '可选择属性

        If hashNumProperty.Count = 0 Then
            MessageBox.Show(Me, "当前构件类型没有可计算属性参数，无法自定义条件!", "汇总条件", MessageBoxButtons.OK)
            Return
        End If
        ' The dialog publishes its result through the shared
        ' SumConditionCustomForm.customleftOperand, which is read after Dispose.
        Dim CustomForm As New SumConditionCustomForm(hashNumProperty, type)
        Dim customResult = CustomForm.ShowDialog()
        CustomForm.Dispose()
        If Not customResult = DialogResult.OK Then Return
        Dim nodeName = Me.tvwCondition.SelectedNode.Name
        Dim PropertyComponentDic = ComponentMethod.CreateComponent(nodeName).GetComponentProperty
        Dim CustomItem = SumConditionCustomForm.customleftOperand
        ' A built-in property is selected by its item in the combo.
        If PropertyComponentDic.ContainsKey(CustomItem) Then

            Dim num As Integer = 0
            For Each kv In PropertyComponentDic
                If kv.Key = CustomItem Then
                    Me.cbeComponentProperty.SelectedItem = CustomItem
                    Return
                End If
                num += 1
            Next
        End If
        cbeComponentProperty.Properties.Items.Clear()

        ' The new operand is added to the set first, then earlier operands for this node; the
        ' merged set replaces the dictionary entry.
        Dim leftProperty = New HashSet(Of String)
        leftProperty.Add(SumConditionCustomForm.customleftOperand)
        If dicCustomLeftOperand.ContainsKey(tvwCondition.SelectedNode.Name) Then
            Dim hash = dicCustomLeftOperand(tvwCondition.SelectedNode.Name)
            For Each sitem In hash
                leftProperty.Add(sitem)
            Next
            dicCustomLeftOperand.Remove(tvwCondition.SelectedNode.Name)
            dicCustomLeftOperand.Add(tvwCondition.SelectedNode.Name, leftProperty)

        Else
            dicCustomLeftOperand.Add(tvwCondition.SelectedNode.Name, leftProperty)

        End If

        ' Built-in names go into the same set instance that is stored in dicCustomLeftOperand, so
        ' afterwards the remembered set for this node also contains every built-in property name.
        For Each kv In PropertyComponentDic
            leftProperty.Add(kv.Key)

        Next
        For Each kv In leftProperty
            cbeComponentProperty.Properties.Items.Add(kv)

        Next
        ' Selects the first item enumerated from the set, which received the new operand first;
        ' the selection raises the property handler that rebuilds the operator and value lists.
        cbeComponentProperty.SelectedIndex = 0

    End Sub

    Private Sub btnConditionNameSet_Click(sender As Object, e As EventArgs) Handles btnConditionNameSet.Click
        If tvwCondition.SelectedNode Is Nothing Then
            MessageBox.Show(Me, "当前没有任何可以选择构件类型，只有有汇总量的时候才可以设置汇总显示名称，请重试", "名称设置", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' The form edits its own deep copy, so Cancel discards its changes; only OK copies the
        ' result back into the working manager.
        Dim displayNameEditForm As SumConditionDisplayNameForm = New SumConditionDisplayNameForm(KindProject)
        displayNameEditForm.SelectNodeName = tvwCondition.SelectedNode.Name
        displayNameEditForm.SumConditionManager = SumConditionManager.DeepClone()
        displayNameEditForm.ShowDialog()
        If Not displayNameEditForm.DialogResult = DialogResult.OK Then
            displayNameEditForm.Dispose()
            Return
        End If
        SumConditionManager.CopyFrom(displayNameEditForm.SumConditionManager)
        displayNameEditForm.Dispose()

        RefeshDisplayName()

    End Sub

    ''' <summary>
    ''' Shows the format stored for the selected type, or clears the box when the type has no
    ''' condition data; assumes a node is selected.
    ''' </summary>
    Private Sub RefeshDisplayName()

        Dim componentType = ComponentMethod.GetComponentType(tvwCondition.SelectedNode.Name)
        Dim Data = SumConditionManager.GetConditionData(componentType)
        If Data Is Nothing Then
            rtbDisplayValue.Text = ""
            Return
        End If
        rtbDisplayValue.Text = Data.DisplayNameFormat


    End Sub

    Private Sub btnDefault_Click(sender As Object, e As EventArgs) Handles btnDefault.Click
        ' Uses the node's Text, which equals its Name because both were set from the same string.
        Dim componentType = ComponentMethod.GetComponentType(tvwCondition.SelectedNode.Text)
        ' The template is chosen by the project's speciality category and the selected type, and
        ' goes into the working copy only.
        _sumConditionManager.ImportPredefinedTemplate(_kindProject.SpecialityCategory, componentType)
        Dim Data = _sumConditionManager.GetConditionData(componentType)
        If Data Is Nothing Then
            rtbDisplayValue.Text = ""
        Else
            rtbDisplayValue.Text = Data.DisplayNameFormat
        End If
        RefreshTableData(tvwCondition.SelectedNode)

    End Sub

    ''' <summary>
    ''' Swaps the focused row with the one above in the bound list; row handles are used as list
    ''' indexes, which assumes the grid is neither sorted nor grouped.
    ''' </summary>
    Private Sub btnUpMove_Click(sender As Object, e As EventArgs)
        '靠上移动 -1
        Dim currentHandle As Integer = gvwSumCondition.FocusedRowHandle
        Dim preHandle As Integer = currentHandle - 1
        Dim currentData = DirectCast(gvwSumCondition.GetRow(currentHandle), SumConditionGridData)
        Dim preData = DirectCast(gvwSumCondition.GetRow(preHandle), SumConditionGridData)
        ' On the first row, GetRow on handle -1 returns Nothing and nothing moves.
        If currentData Is Nothing OrElse preData Is Nothing Then Return
        Dim dataList = DirectCast(gcSumCondition.DataSource, List(Of SumConditionGridData))
        Dim tmp = preData
        dataList(preHandle) = dataList(currentHandle)
        dataList(currentHandle) = tmp
        ' Only the grid's list order changes; the condition manager is not reordered here.
        gcSumCondition.DataSource = dataList
        gcSumCondition.RefreshDataSource()
        gvwSumCondition.FocusedRowHandle = preHandle
    End Sub

    ''' <summary>
    ''' Mirror of btnUpMove_Click: swaps with the next row and does nothing on the last row, where
    ''' the next handle has no row.
    ''' </summary>
    Private Sub btnDownMove_Click(sender As Object, e As EventArgs)
        '靠下移动 + 1
        Dim currentHandle As Integer = gvwSumCondition.FocusedRowHandle
        Dim nextHandle As Integer = currentHandle + 1
        Dim currentData = DirectCast(gvwSumCondition.GetRow(currentHandle), SumConditionGridData)
        Dim nextData = DirectCast(gvwSumCondition.GetRow(nextHandle), SumConditionGridData)
        If currentData Is Nothing OrElse nextData Is Nothing Then Return
        Dim dataList = DirectCast(gcSumCondition.DataSource, List(Of SumConditionGridData))
        Dim tmp = nextData
        dataList(nextHandle) = dataList(currentHandle)
        dataList(currentHandle) = tmp
        gcSumCondition.DataSource = dataList
        gcSumCondition.RefreshDataSource()
        gvwSumCondition.FocusedRowHandle = nextHandle
    End Sub

    Private Sub cbeComponentProperty_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbeComponentProperty.SelectedIndexChanged

        '获取当前树节点
        Dim CurrentNode = tvwCondition.SelectedNode
        If CurrentNode Is Nothing Then Return
        '获取属性
        Dim CurrentValue = cbeComponentProperty.SelectedItem
        If CurrentValue Is Nothing Then Return

        '清空条件值
        cbeConditionValue.Properties.Items.Clear()
        cbeLogicExpression.Properties.Items.Clear()

        Dim PropertyComponentDic As Dictionary(Of String, String)


        ' A left operand that is not a key of the built-in property map is a custom expression,
        ' which is given the numeric comparison operators.
        PropertyComponentDic = ComponentMethod.CreateComponent(CurrentNode.Name).GetComponentProperty

        If Not PropertyComponentDic.ContainsKey(CurrentValue.ToString) Then

            cbeLogicExpression.Properties.Items.Add("等于")
            cbeLogicExpression.Properties.Items.Add("大于")
            cbeLogicExpression.Properties.Items.Add("小于")
            cbeLogicExpression.Properties.Items.Add("大于等于")
            cbeLogicExpression.Properties.Items.Add("小于等于")
            cbeLogicExpression.Properties.Items.Add("不等于")
        Else

            ' Built-in numeric properties get the six comparisons; other built-in properties get
            ' only equality and the contain tests. Every text added here must be a key of
            ' dicStringToLogicOperatorType.
            If ComponentMethod.IsNumericalProperty(CurrentValue.ToString) Then
                cbeLogicExpression.Properties.Items.Add("等于")
                cbeLogicExpression.Properties.Items.Add("大于")
                cbeLogicExpression.Properties.Items.Add("小于")
                cbeLogicExpression.Properties.Items.Add("大于等于")
                cbeLogicExpression.Properties.Items.Add("小于等于")
                cbeLogicExpression.Properties.Items.Add("不等于")
            Else
                cbeLogicExpression.Properties.Items.Add("等于")
                cbeLogicExpression.Properties.Items.Add("包含")
                cbeLogicExpression.Properties.Items.Add("不包含")
            End If

        End If


        '获取所有属性的不同值，用于条件值
        Dim ConditionValueHashSet As HashSet(Of String)
        ConditionValueHashSet = New HashSet(Of String)

        ' Suggested values are the distinct values that this property has on every summed
        ' component of the node's type; components whose ID no longer resolves are skipped.
        For Each item As SumQuantityData In KindProject.SumQuantityItem.Item
            If CurrentNode.Name <> item.ComponentType.ToString() Then
                Continue For
            End If
            Dim com = item.SumQuantityItem.KindProjData.GetComponentById(item.ID)
            If com Is Nothing Then Continue For
            Dim PropertyComponentDic2 = com.GetComponentProperty()
            For Each kv In PropertyComponentDic2
                If CurrentValue.ToString() <> kv.Key Then
                    Continue For
                End If
                ConditionValueHashSet.Add(kv.Value)
            Next
        Next
        Dim PropertyComponentDic3 = ComponentMethod.CreateComponent(ComponentMethod.GetComponentType(CurrentNode.Name)).GetComponentProperty
        ' Only built-in properties can be excluded, so only they get the "不参与汇总" entry, which is
        ' inserted ahead of the values at index 0.
        If PropertyComponentDic3.ContainsKey(CurrentValue.ToString) Then

            cbeConditionValue.Properties.Items.Add("不参与汇总")
        End If

        For Each kv In ConditionValueHashSet
            cbeConditionValue.Properties.Items.Add(kv)
        Next

        ' Assumes both lists hold items; the operator list always has at least three.
        cbeLogicExpression.SelectedIndex = 0
        cbeConditionValue.SelectedIndex = 0
    End Sub

    Private Sub tvwCondition_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwCondition.AfterSelect
        ' The grid and display name are redrawn first; the property combo is then rebuilt from
        ' scratch for the new node.
        RefreshTableData(e.Node)


        RefeshDisplayName()

        Me.cbeComponentProperty.Properties.Items.Clear()
        cbeConditionValue.Properties.Items.Clear()
        Me.ricboShowProperty.Items.Clear()
        Me.cbeComponentProperty.Text = Nothing
        cbeConditionValue.Text = Nothing

        ' The selected node's Name is read here, which matches e.Node because AfterSelect fires
        ' after the selection has changed.
        Dim componentType = ComponentMethod.GetComponentType(tvwCondition.SelectedNode.Name)

        Dim ConditonData = _sumConditionManager.GetConditionData(componentType)

        Dim ComponentPropertyHashSet As HashSet(Of String) = New HashSet(Of String)
        If ConditonData IsNot Nothing Then

            For Each Item In ConditonData.Item
                ' Runs of ASCII letters are taken as abbreviations. Only runs that map to a
                ' non-empty name are replaced, each at its own position.
                Dim PropertyValueString = String.Format(New AzFormat.AbbreviationPropertyNameFormat(), "{0}", Item.LeftOperand)

                ComponentPropertyHashSet.Add(PropertyValueString)
            Next
            ' Operands already used by conditions are merged with those remembered for the node,
            ' and the merged set replaces the dictionary entry; with no condition data the entry
            ' is left untouched.
            If (dicCustomLeftOperand.ContainsKey(tvwCondition.SelectedNode.Name)) Then
                Dim leftProperty = dicCustomLeftOperand(tvwCondition.SelectedNode.Name)
                For Each sitem In leftProperty
                    ComponentPropertyHashSet.Add(sitem)
                Next
                dicCustomLeftOperand.Remove(tvwCondition.SelectedNode.Name)
                dicCustomLeftOperand.Add(tvwCondition.SelectedNode.Name, ComponentPropertyHashSet)
            Else
                dicCustomLeftOperand.Add(tvwCondition.SelectedNode.Name, ComponentPropertyHashSet)

            End If

        End If
        ' Built-in names are added after the remembered operands, so operands from existing
        ' conditions and custom expressions come first in the combo.
        Dim PropertyComponentDic = ComponentMethod.CreateComponent(componentType).GetComponentProperty

        hashNumProperty.Clear()
        For Each kv In PropertyComponentDic
            ComponentPropertyHashSet.Add(kv.Key)
            If ComponentMethod.IsNumericalProperty(kv.Key) Then
                hashNumProperty.Add(kv.Key)
            End If
        Next


        For Each kv In ComponentPropertyHashSet
            Me.cbeComponentProperty.Properties.Items.Add(kv)
        Next


        ' Selecting index 0 raises cbeComponentProperty_SelectedIndexChanged, which fills the
        ' operator and value combos for that property.
        Me.cbeComponentProperty.SelectedIndex = 0


    End Sub

    Private Sub ribtnDelete_Click(sender As Object, e As EventArgs) Handles ribtnDelete.Click

        Dim gridData = DirectCast(gvwSumCondition.GetFocusedRow, SumConditionGridData)
        If gridData Is Nothing Then Return

        Dim currentHandle = gvwSumCondition.FocusedRowHandle


        Dim componentType = ComponentMethod.GetComponentType(tvwCondition.SelectedNode.Name)
        Dim re As Boolean

        ' Despite its name, IsExpressionData is True for exclusion rows, which are removed by
        ' property name; condition rows are removed by their LogicExpression object.
        If gridData.IsExpressionData Then

            Dim data = gridData.ComponentProperty


            re = Me._sumConditionManager.RemoveExcludeProperty(componentType, data)


        Else
            Dim Data1 = Me._sumConditionManager.GetConditionData(componentType)

            re = Me._sumConditionManager.RemoveCondition(componentType, gridData.LogicExpressionData)


        End If
        RefreshTableData(tvwCondition.SelectedNode)

        ' After a successful removal the grid is rebuilt and focus moves to the row above;
        ' deleting row 0 yields handle -1.
        If re Then

            gvwSumCondition.FocusedRowHandle = currentHandle - 1
        End If


    End Sub


    ''' <summary>
    ''' 检查添加的LogicOperatorTypeData是否合法
    ''' </summary>
    Private Function IsAllowInsertData(logicExpressionData As LogicExpression) As Boolean
        '条件值是数值类型，但输入不合法
        Dim componentType = ComponentMethod.GetComponentType(tvwCondition.SelectedNode.Name)
        Dim Data = _sumConditionManager.GetConditionData(componentType)
        ' Only left operands that map back to a numeric property are checked; every other operand,
        ' including expressions that map to no numeric name, is allowed.
        If ComponentMethod.IsNumericalProperty(BaseData.BaseConfig.GetPropertyNameByAbbreviation(logicExpressionData.LeftOperand)) Then
            Dim doubleTryParse As Double
            ' The value must survive a parse and ToString round trip under the current culture:
            ' "12.5" passes, while "12.50" gives "12.5" and "abc" gives "0", so both fail.
            Double.TryParse(logicExpressionData.RightOperand, doubleTryParse)
            If Not doubleTryParse.ToString = logicExpressionData.RightOperand Then
                Return False
            End If
        End If
        Return True
    End Function
    Private Sub RefreshTableData(NodeDate As TreeNode)

        ' The grid is emptied first, so a type with no condition data shows an empty table rather
        ' than the previous node's rows.
        gcSumCondition.DataSource = Nothing

        Dim componentType = ComponentMethod.GetComponentType(NodeDate.Name)

        Dim ConditonData = _sumConditionManager.GetConditionData(componentType)
        If ConditonData Is Nothing Then
            Return
        End If

        Dim gridDataList As New List(Of SumConditionGridData)
        If Not _sumConditionManager.GetConditionData(componentType) Is Nothing Then

            '其他属性添加汇总类型
            For Each item In _sumConditionManager.GetConditionData(componentType).Item
                gridDataList.Add(New SumConditionGridData(item))
            Next
        End If

        ' Exclusion rows follow the expression rows; empty exclusion strings are skipped because
        ' the row constructor throws on them.
        For j = 0 To ConditonData.ExcludeProperties.Count - 1 Step +1
            Dim propertyHashSet = _sumConditionManager.GetConditionData(componentType).ExcludeProperties(j)
            If propertyHashSet = "" Then Continue For
            Dim sumconditionGridData = New SumConditionGridData(Nothing, propertyHashSet)
            sumconditionGridData.LogicExpressionType = propertyHashSet

            gridDataList.Add(sumconditionGridData)
        Next

        gcSumCondition.DataSource = gridDataList
    End Sub

    ''' <summary>
    ''' Copies the working clone into the project's manager; until this is called, every edit in the
    ''' editor affects only the clone.
    ''' </summary>
    Public Sub SaveConditonData()
        KindProject.SumConditionManager.CopyFrom(_sumConditionManager)
    End Sub

    ''' <summary>
    ''' Applies the display-name text when the box loses focus, but only for a type that already has
    ''' condition data.
    ''' </summary>
    Private Sub rtbDisplayValue_LostFocus(sender As Object, e As EventArgs) Handles rtbDisplayValue.LostFocus
        If tvwCondition.SelectedNode Is Nothing Then Return
        Dim componentType = ComponentMethod.GetComponentType(tvwCondition.SelectedNode.Name)

        Dim Data = SumConditionManager.GetConditionData(componentType)
        If Data Is Nothing Then
            Return
        End If

        ' Empty text removes the format; a rejected format shows the exception message and leaves
        ' the box text unchanged.
        If rtbDisplayValue.Text.Length = 0 Then
            SumConditionManager.RemoveDisplayFormat(componentType)
        Else

            Try
                SumConditionManager.AddDisplayNameFormate(componentType, rtbDisplayValue.Text)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' One grid row: either a stored condition expression or an exclusion shown as a
    ''' pseudo-expression "property 等于 不参与汇总". Its setters are empty, so grid edits never change the
    ''' row.
    ''' </summary>
    Public Class SumConditionGridData


        Private _componentProperty As String
        Private _conditionType As LogicOperatorType
        Private _conditionValue As String
        Public Property LogicExpressionData As LogicExpression
        Public Property IsExpressionData As Boolean
        Public Property ComponentProperty As String
            Get
                ' The stored operand is kept as abbreviations and is converted back to property
                ' names only for display.
                Return String.Format(New AzFormat.AbbreviationPropertyNameFormat(), "{0}", _componentProperty)
            End Get
            Set(value As String)

            End Set
        End Property

        Public Property LogicExpressionType As String
            Get
                ' Maps the stored operator to its text and falls back to "等于" for an operator
                ' missing from dicLogicOperatorTypeToString.
                For Each kv In dicLogicOperatorTypeToString
                    If kv.Key <> _conditionType Then
                        Continue For
                    End If
                    Return kv.Value
                Next

                Return "等于"
            End Get

            Set(value As String)

            End Set
        End Property
        Public Property ConditionValue As String
            Get
                Return _conditionValue
            End Get

            Set(value As String)

            End Set
        End Property

        ''' <summary>
        ''' Without an expression, a non-empty exclusion name is required, or an exception is
        ''' thrown.
        ''' </summary>
        Public Sub New(logicExpressionData As LogicExpression, Optional ExcludePropertie As String = Nothing)
            IsExpressionData = False

            If logicExpressionData Is Nothing Then
                If ExcludePropertie = "" Then
                    Throw New Exception("logicExpressionData不能为空")
                End If

                ' The synthetic expression only fills the display fields; LogicExpressionData
                ' stays Nothing for exclusion rows.
                logicExpressionData = New LogicExpression(ExcludePropertie, LogicOperatorType.Equal, "不参与汇总")

                _componentProperty = logicExpressionData.LeftOperand
                _conditionType = logicExpressionData.OperatorType
                _conditionValue = logicExpressionData.RightOperand

                IsExpressionData = True

            Else
                _LogicExpressionData = logicExpressionData
                _componentProperty = logicExpressionData.LeftOperand
                _conditionType = logicExpressionData.OperatorType
                _conditionValue = logicExpressionData.RightOperand

            End If


        End Sub
    End Class
    ''' <summary>
    ''' Combo text to operator. Every operator text that the property handler offers must appear
    ''' here, or the add handler cannot resolve it.
    ''' </summary>
    Private Shared ReadOnly dicStringToLogicOperatorType As New Dictionary(Of String, LogicOperatorType) From {
            {"大于", LogicOperatorType.Greater},
            {"小于", LogicOperatorType.Less},
            {"等于", LogicOperatorType.Equal},
            {"包含", LogicOperatorType.Contain},
            {"大于等于", LogicOperatorType.GreaterOrEqual},
            {"小于等于", LogicOperatorType.LessOrEqual},
            {"不包含", LogicOperatorType.NoContain},
            {"不等于", LogicOperatorType.NoEqual}
            }

    ''' <summary>
    ''' Inverse of dicStringToLogicOperatorType, used to show a row's operator; the two maps must
    ''' stay in step.
    ''' </summary>
    Private Shared ReadOnly dicLogicOperatorTypeToString As New Dictionary(Of LogicOperatorType, String) From {
            {LogicOperatorType.Greater, "大于"},
            {LogicOperatorType.Less, "小于"},
            {LogicOperatorType.Equal, "等于"},
            {LogicOperatorType.Contain, "包含"},
            {LogicOperatorType.GreaterOrEqual, "大于等于"},
            {LogicOperatorType.LessOrEqual, "小于等于"},
            {LogicOperatorType.NoContain, "不包含"},
            {LogicOperatorType.NoEqual, "不等于"}
            }

    ''' <summary>
    ''' Keyed by tree node name; holds the left operands offered in the property combo for that
    ''' type, custom expressions included, and keeps them across node switches for the editor's
    ''' lifetime.
    ''' </summary>
    Private dicCustomLeftOperand As New Dictionary(Of String, HashSet(Of String))
End Class
