' A dialog for editing a physical quantity item's custom multi-level grouping. A grid holds a pool
' of groupable properties, chosen by the project's speciality. A tree holds ten fixed levels, and
' properties are moved between the pool and the levels and reordered inside the tree. On load, the
' groupings already stored on the item are placed under their levels and taken out of the pool.
' After each tree edit, IDs are reallocated, the tree is rebound and fully expanded, and focus is
' found again by ID. OK turns each non-empty level into an array of group parameters and writes it
' back to the item, together with the remark type and the checkbox state.
Imports System.ComponentModel
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Document
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.NetExtension.DataEx
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace AzControl
Public Class PhysicalCustomSumForm
    ''' <summary>
    ''' 层级数据
    ''' </summary>
    Private Class LevelData
        Inherits TreeData

        Public Overrides Property Name() As String
            Get
                Return MyBase.Name
            End Get
            Set(Value As String)
                ' Renaming is refused because GetGroupParameter derives the grouping purely from
                ' the name.
                Throw New Exception("不允许对修改该属性值！")
            End Set
        End Property

        ''' <summary>
        ''' Both AddChildData overloads throw so that a property stays a leaf, keeping the tree at
        ''' root, then levels, then properties, which the move buttons rely on.
        ''' </summary>
        Public Overrides Sub AddChildData(childData As TreeData, Optional recursive As Boolean = True)
            Throw New Exception("该类型数据不允许添加子级！")
        End Sub

        Public Overrides Function AddChildData(dataName As String) As TreeData
            Throw New Exception("该类型数据不允许添加子级！")
        End Function

        Public Function GetGroupParameter() As PhysicalGroupParameter
            ' Three names map to built-in group types with an empty property name, and any other
            ' name groups by that property; for example "材质" gives Property with "材质". The load
            ' loop maps these types back to the same names.
            Select Case Name
                Case "楼层"
                    Return New PhysicalGroupParameter(QuantityGroupType.Floor, "")
                Case "系统/回路"
                    Return New PhysicalGroupParameter(QuantityGroupType.System, "")
                Case "区域"
                    Return New PhysicalGroupParameter(QuantityGroupType.RegionId, "")
                Case Else
                    Return New PhysicalGroupParameter(QuantityGroupType.Property, Name)
            End Select
        End Function

        Public ReadOnly Property Category As String

        Public Sub New(category As String, name As String, order As Integer)
            MyBase.New(name)
            ' A blank category is rejected and a valid one is stored trimmed.
            If String.IsNullOrWhiteSpace(category) Then Throw New Exception("构造函数参数""category""不能为空！")
            _category = category.Trim
            _order = order
        End Sub

        ''' <summary>
        ''' Against another LevelData it compares category text first and then name; against other
        ''' TreeData it falls back to the base comparison.
        ''' </summary>
        Public Overrides Function CompareTo(other As TreeData) As Integer
            Dim otherLevel As LevelData = TryCast(other, LevelData)
            If otherLevel Is Nothing Then Return MyBase.CompareTo(other)
            Dim result As Integer = _category.CompareTo(otherLevel._category)
            If result = 0 Then result = Name.CompareTo(other.Name)
            Return result
        End Function

        ''' <summary>
        ''' One-based position of the property in its speciality table, assigned during load.
        ''' </summary>
        ReadOnly Property Order As Integer
    End Class

    ''' <summary>
    ''' Maps each electrical property name to the grid category it is listed under; load numbers the
    ''' entries in enumeration order to set Order.
    ''' </summary>
    Private Shared ReadOnly ElecPropertyNames As New Dictionary(Of String, String) From {
        {"楼层", "常用"},
        {"系统/回路", "常用"},
        {"区域", "常用"},
        {"系统类型", "常用"},
        {"材质", "常用"},
        {"构件类型", "常用"},
        {"构件名称", "常用"},
        {"公称直径(mm)", "常用"},
        {"宽度(mm)", "常用"},
        {"高度(mm)", "常用"},
        {"厚度(mm)", "常用"},
        {"管径(mm)", "尺寸"},
        {"截面面积(㎡)", "尺寸"},
        {"截面面积(mm²)", "尺寸"},
        {"配管规格", "规格"},
        {"配线规格1", "规格"},
        {"配线规格2", "规格"},
        {"类型", "类型"},
        {"配线类型", "类型"},
        {"支吊架类型", "类型"},
        {"计量单位", "其它"},
        {"套管类别", "其它"},
        {"安装方式", "其它"},
        {"安装位置", "其它"},
        {"敷设方式", "其它"},
        {"敷设类别", "其它"},
        {"配线根数1", "其它"},
        {"配线根数2", "其它"},
        {"芯数", "其它"},
        {"开关模数", "其它"},
        {"超高", "其它"},
        {"是否吊架", "其它"},
        {"是否刷漆", "其它"}
    }

    ''' <summary>
    ''' Same mapping as the electrical table, for plumbing and heating projects.
    ''' </summary>
    Private Shared ReadOnly PlumPropertyNames As New Dictionary(Of String, String) From {
        {"楼层", "常用"},
        {"系统/回路", "常用"},
        {"区域", "常用"},
        {"系统类型", "常用"},
        {"材质", "常用"},
        {"构件类型", "常用"},
        {"构件名称", "常用"},
        {"公称直径(mm)", "常用"},
        {"宽度(mm)", "常用"},
        {"高度(mm)", "常用"},
        {"厚度(mm)", "常用"},
        {"保温厚度(mm)", "尺寸"},
        {"管径(mm)", "尺寸"},
        {"公称外径(mm)", "尺寸"},
        {"截面面积(㎡)", "尺寸"},
        {"体积(m³)", "尺寸"},
        {"规格形状", "规格"},
        {"类型", "类型"},
        {"管道类型", "类型"},
        {"阀门类型", "类型"},
        {"计量单位", "其它"},
        {"套管类别", "其它"},
        {"安装方式", "其它"},
        {"安装位置", "其它"},
        {"连接方式", "其它"},
        {"设备重量(t)", "其它"},
        {"超高", "其它"},
        {"带保护层", "其它"},
        {"是否保温", "其它"},
        {"是否吊架", "其它"},
        {"是否刷漆", "其它"}
    }

    ''' <summary>
    ''' Same mapping, for ventilation and air-conditioning projects.
    ''' </summary>
    Private Shared ReadOnly HvacPropertyNames As New Dictionary(Of String, String) From {
        {"楼层", "常用"},
        {"系统/回路", "常用"},
        {"区域", "常用"},
        {"系统类型", "常用"},
        {"材质", "常用"},
        {"构件类型", "常用"},
        {"构件名称", "常用"},
        {"公称直径(mm)", "常用"},
        {"宽度(mm)", "常用"},
        {"高度(mm)", "常用"},
        {"厚度(mm)", "常用"},
        {"壁厚(mm)", "尺寸"},
        {"保温厚度(mm)", "尺寸"},
        {"管径(mm)", "尺寸"},
        {"公称外径(mm)", "尺寸"},
        {"长度(mm)", "尺寸"},
        {"截面面积(㎡)", "尺寸"},
        {"气管管径(mm)", "尺寸"},
        {"气管保温厚度(mm)", "尺寸"},
        {"液管管径(mm)", "尺寸"},
        {"液管保温厚度(mm)", "尺寸"},
        {"类型", "类型"},
        {"管道类型", "类型"},
        {"阀门类型", "类型"},
        {"风管类型", "类型"},
        {"计量单位", "其它"},
        {"系统类别", "其它"},
        {"套管类别", "其它"},
        {"安装方式", "其它"},
        {"安装位置", "其它"},
        {"连接方式", "其它"},
        {"盘管形式", "其它"},
        {"片数(片)", "其它"},
        {"设备重量(kg)", "其它"},
        {"设备重量(t)", "其它"},
        {"超高", "其它"},
        {"考虑厚度", "其它"},
        {"带保护层", "其它"},
        {"是否保温", "其它"},
        {"是否吊架", "其它"},
        {"是否刷漆", "其它"}
    }

    ''' <summary>
    ''' A Nothing item is rejected. The checkbox and the panel's enabled state start from the item's
    ''' SumByCustomGroup flag. The combo lists the remark captions and preselects the one whose
    ''' value equals the item's remark type; with no match, its Text is set to Nothing.
    ''' </summary>
    Public Sub New(quantityItem As PhysicalQuantityItem)

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        If quantityItem Is Nothing Then Throw New Exception("构造函数参数""quantityItem""不能为Nothing(C#为null)！")
        _quantityItem = quantityItem
        chkSumByCustom.Checked = _quantityItem.SumByCustomGroup
        tpnlMain.Enabled = chkSumByCustom.Checked
        Dim defaultRemark As String = Nothing
        For Each kvRemark In dicRemarkType
            cboRemarkType.Properties.Items.Add(kvRemark.Key)
            If kvRemark.Value = quantityItem.VertGxFormulaRemarkType Then defaultRemark = kvRemark.Key
        Next

        cboRemarkType.Text = defaultRemark
    End Sub

    ''' <summary>
    ''' Caption-to-remark-type table; the combo shows the keys, and OK looks the chosen text up here
    ''' again.
    ''' </summary>
    Private ReadOnly dicRemarkType As New Dictionary(Of String, VertGxFormulaRemarkType) From {
        {"默认", VertGxFormulaRemarkType.None},
        {"构件类型", VertGxFormulaRemarkType.ComponentType},
        {"构件名称", VertGxFormulaRemarkType.SystemName},
        {"垂直符号", VertGxFormulaRemarkType.EntityPackingSymbol},
        {"不显示", VertGxFormulaRemarkType.ClearRemark}
    }

    Public ReadOnly Property QuantityItem As PhysicalQuantityItem
        Get
            Return _quantityItem
        End Get
    End Property

    Private ReadOnly lisProperty As New List(Of LevelData)
    ''' <summary>
    ''' Root whose ten children are the levels; LevelData nodes hang beneath the levels.
    ''' </summary>
    Private ReadOnly levelRoot As New TreeData("Root")
    Private ReadOnly _quantityItem As PhysicalQuantityItem

    Private Sub PhysicalCustomSumForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim lisLevelData As New Dictionary(Of String, LevelData)
        Dim propertyNames As Dictionary(Of String, String) = Nothing
        '根据专业添加属性
        Select Case _quantityItem.KindProject.SpecialityCategory
            Case AzSpecialityCategory.电气工程
                propertyNames = ElecPropertyNames
            Case AzSpecialityCategory.水暖工程
                propertyNames = PlumPropertyNames
            Case AzSpecialityCategory.通风空调
                propertyNames = HvacPropertyNames
            ' Other specialities get an empty pool, so any stored grouping for them throws
            ' KeyNotFoundException at the lookup below.
            Case Else
                propertyNames = New Dictionary(Of String, String)
        End Select

        Dim orderIndex As Integer = 1
        For Each propertyName In propertyNames
            lisLevelData.Add(propertyName.Key, New LevelData(propertyName.Value, propertyName.Key, orderIndex))
            orderIndex += 1
        Next

        '添加级数
        For levelNum = 1 To 10
            ' Ten levels are always created; stored level i is placed under child i, so more than
            ' ten stored levels would index past them.
            levelRoot.AddChildData($"第{levelNum}级")
        Next

        '确定第1到N级
        If QuantityItem.GroupLevel IsNot Nothing Then
            For i As Integer = 0 To QuantityItem.GroupLevel.Count - 1
                For Each groupParameter In QuantityItem.GroupLevel(i)
                    Dim paraName As String
                    Select Case groupParameter.GroupType
                        Case QuantityGroupType.Floor
                            paraName = "楼层"
                        Case QuantityGroupType.System
                            paraName = "系统/回路"
                        Case QuantityGroupType.RegionId
                            paraName = "区域"
                        Case Else
                            paraName = groupParameter.PropertyName
                    End Select
                    ' Moving the entry from the pool into the tree stops a property from showing
                    ' in both places; a name stored twice fails the lookup the second time.
                    levelRoot.ChildDatas(i).AddChildData(lisLevelData(paraName), True)
                    lisLevelData.Remove(paraName)
                Next
            Next
        End If

        ' IDs are allocated before binding because later code refocuses nodes through
        ' FindNodeByKeyID.
        levelRoot.AllocateTempID(False)
        tlSumLevel.DataSource = levelRoot.GetListChildDatas()
        tlSumLevel.ExpandAll()

        '属性列表
        gcPropertyList.DataSource = lisLevelData.Values.ToList()
        gvwPropertyList.ExpandAllGroups()
    End Sub


#Region "搜索表头"

    Private Sub beSearch_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles beSearch.ButtonClick
        ' The clear button empties the text first, so the following call removes the filter; other
        ' buttons filter by the trimmed text.
        If e.Button.Caption = "清除" Then
            beSearch.Text = Nothing
        End If
        gvwPropertyList.ApplyFindFilter(beSearch.Text.Trim)
    End Sub

    Private Sub beSearch_LostFocus(sender As Object, e As EventArgs) Handles beSearch.LostFocus
        ' Whitespace-only text is reset to Nothing.
        If String.IsNullOrWhiteSpace(beSearch.Text) Then
            beSearch.Text = Nothing
        End If
    End Sub

    Private Sub beSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles beSearch.KeyDown
        ' Enter applies the same find filter as the buttons.
        If e.KeyCode = Keys.Enter Then
            Dim searchText As String = beSearch.Text.Trim
            gvwPropertyList.ApplyFindFilter(searchText)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' 使用自定义分级汇总
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub chkSumByCustom_CheckedChanged(sender As Object, e As EventArgs) Handles chkSumByCustom.CheckedChanged
        tpnlMain.Enabled = chkSumByCustom.Checked
    End Sub

    ''' <summary>
    ''' 属性排序
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub gvwPropertyList_CustomColumnSort(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnSortEventArgs) Handles gvwPropertyList.CustomColumnSort
        ' Only the name column is customised; it sorts by Order so properties keep their table
        ' sequence instead of alphabetical order.
        If Not e.Column.Equals(gdcName) Then Exit Sub
        Dim levelData1 As LevelData = CType(e.RowObject1, LevelData)
        Dim levelData2 As LevelData = CType(e.RowObject2, LevelData)
        e.Result = levelData1.Order.CompareTo(levelData2.Order)
        e.Handled = True
    End Sub

    Private Sub gvwPropertyList_CustomDrawRowIndicator(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowIndicatorCustomDrawEventArgs) Handles gvwPropertyList.CustomDrawRowIndicator
        ' Group rows have negative handles and are skipped, and data rows are numbered from 1.
        If e.RowHandle >= 0 AndAlso e.Info.IsRowIndicator Then
            e.Info.DisplayText = (e.RowHandle + 1).ToString()
        End If
    End Sub

    ''' <summary>
    ''' 设置移入按钮的可用状态
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub gvwPropertyList_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles gvwPropertyList.FocusedRowChanged
        ' Moving in needs a data row; a focused group row has a negative handle.
        sbtnMoveInto.Enabled = e.FocusedRowHandle >= 0
    End Sub

    ''' <summary>
    ''' 现状级别焦点变化设置按钮可用状态
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub tlSumLevel_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles tlSumLevel.FocusedNodeChanged
        ' Level-0 tree nodes are the levels themselves and cannot be moved. Up is allowed when the
        ' previous visible node is a property, or a level that has an earlier level: the first
        ' property of 第2级 can go up into 第1级, but the first of 第1级 cannot. Down is allowed
        ' whenever any node follows.
        If e.Node.Level = 0 Then
            sbtnMoveOut.Enabled = False
            sbtnMoveUp.Enabled = False
            sbtnMoveDown.Enabled = False
        Else
            sbtnMoveOut.Enabled = True
            Dim prevNode As TreeListNode = e.Node.PrevVisibleNode
            sbtnMoveUp.Enabled = prevNode IsNot Nothing AndAlso (prevNode.Level > 0 OrElse prevNode.PrevNode IsNot Nothing)
            sbtnMoveDown.Enabled = e.Node.NextVisibleNode IsNot Nothing
        End If

    End Sub

    ''' <summary>
    ''' 属性移入分级
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub sbtnMoveInto_Click(sender As Object, e As EventArgs) Handles sbtnMoveInto.Click, gvwPropertyList.DoubleClick

        ' The target level is the focused level, or the parent of a focused property, and the
        ' property is appended at its end. A tree focus is required here, since parentLevelD is
        ' used without a check.
        Dim levelData As LevelData = TryCast(gvwPropertyList.GetFocusedRow(), LevelData)
        If levelData Is Nothing Then Exit Sub
        Dim parentLevelD As TreeData = TryCast(tlSumLevel.GetFocusedRow(), TreeData)
        If TypeOf parentLevelD Is LevelData Then parentLevelD = parentLevelD.Parent
        parentLevelD.AddChildData(levelData, True)
        levelRoot.AllocateTempID(False)
        tlSumLevel.DataSource = levelRoot.GetListChildDatas()
        tlSumLevel.ExpandAll()
        Me.tlSumLevel.FocusedNode = tlSumLevel.FindNodeByKeyID(levelData.ID)

        ' Deleting the grid row also removes the property from the bound pool list.
        gvwPropertyList.DeleteSelectedRows()
    End Sub

    ''' <summary>
    ''' 属性移出分级
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub sbtnMoveOut_Click(sender As Object, e As EventArgs) Handles sbtnMoveOut.Click
        Dim levelData As LevelData = TryCast(tlSumLevel.GetFocusedRow(), LevelData)
        If levelData Is Nothing Then Exit Sub

        ' Relies on the pool having been bound as a List in load.
        Dim dataSource As List(Of LevelData) = CType(gcPropertyList.DataSource, List(Of LevelData))
        dataSource.Add(levelData)
        gvwPropertyList.RefreshData()

        ' The node is removed from the view and then detached from its level in the data.
        Me.tlSumLevel.DeleteSelectedNodes()
        levelData.Remove(False)

        ' Refocuses the returned property in the grid.
        gvwPropertyList.FocusedRowHandle = gvwPropertyList.FindRow(levelData)
    End Sub

    ''' <summary>
    ''' 属性上移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub sbtnMoveUp_Click(sender As Object, e As EventArgs) Handles sbtnMoveUp.Click
        Dim focusLevelData As TreeData = CType(tlSumLevel.GetFocusedRow(), TreeData)
        Dim prevLevelData As TreeData = CType(tlSumLevel.GetDataRecordByNode(tlSumLevel.FocusedNode.PrevVisibleNode), TreeData)
        ' Siblings simply swap places.
        If focusLevelData.Parent.Equals(prevLevelData.Parent) Then
            focusLevelData.Parent.SwopData(focusLevelData, prevLevelData)
        Else
            ' When the previous visible node is a level (TreeData level 1), the property moves to
            ' the end of the level before it; for example, the first property of 第3级 becomes the
            ' last of 第2级.
            If prevLevelData.Level = 1 Then
                prevLevelData = CType(tlSumLevel.GetDataRecordByNode(tlSumLevel.FocusedNode.PrevVisibleNode.PrevNode), TreeData)
                prevLevelData.InsertChildData(focusLevelData, prevLevelData.ChildDatas.Count, True)
            Else
                ' Otherwise it is inserted before the last child of the previous node's parent.
                prevLevelData.Parent.InsertChildData(focusLevelData, prevLevelData.Parent.ChildDatas.Count - 1, True)
            End If
        End If
        ' Rebinding and reallocating IDs refresh the tree, and focus follows the moved data by its
        ' ID.
        levelRoot.AllocateTempID(False)
        Me.tlSumLevel.DataSource = levelRoot.GetListChildDatas()
        Me.tlSumLevel.ExpandAll()
        Me.tlSumLevel.FocusedNode = tlSumLevel.FindNodeByKeyID(focusLevelData.ID)
    End Sub

    ''' <summary>
    ''' 属性下移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub sbtnMoveDown_Click(sender As Object, e As EventArgs) Handles sbtnMoveDown.Click
        Dim focusLevelData As TreeData = CType(tlSumLevel.GetFocusedRow(), TreeData)
        Dim prevLevelData As TreeData = CType(tlSumLevel.GetDataRecordByNode(tlSumLevel.FocusedNode.NextVisibleNode), TreeData)
        ' Despite its name, prevLevelData holds the next visible node; siblings swap.
        If focusLevelData.Parent.Equals(prevLevelData.Parent) Then
            focusLevelData.Parent.SwopData(focusLevelData, prevLevelData)
        Else
            ' Otherwise the next visible node is the following level, and the property becomes its
            ' first child; for example, the last of 第1级 becomes the first of 第2级.
            prevLevelData.InsertChildData(focusLevelData, 0, True)
        End If
        levelRoot.AllocateTempID(False)
        tlSumLevel.DataSource = levelRoot.GetListChildDatas()
        tlSumLevel.ExpandAll()
        Me.tlSumLevel.FocusedNode = tlSumLevel.FindNodeByKeyID(focusLevelData.ID)
    End Sub

    Private Sub sbtnOK_Click(sender As Object, e As EventArgs) Handles sbtnOK.Click
        Dim list As New List(Of IEnumerable(Of PhysicalGroupParameter))
        ' Empty levels are skipped, so gaps collapse: properties under levels 1 and 3 give a
        ' two-entry list, which reloads under 第1级 and 第2级.
        For Each level In levelRoot.ChildDatas
            If level.ChildDatas.Count = 0 Then
            Else
                Dim arr(level.ChildDatas.Count - 1) As PhysicalGroupParameter
                For i As Integer = 0 To level.ChildDatas.Count - 1
                    arr(i) = CType(level.ChildDatas(i), LevelData).GetGroupParameter
                Next

                list.Add(arr)
            End If
        Next
        ' The warning appears only when custom grouping is on and at least one level has
        ' properties.
        If chkSumByCustom.Checked AndAlso list.Count > 0 Then
            MessageBox.Show(Me, "采用自定义分级汇总模式，实物量报表将不支持编辑！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Dim remarkType As VertGxFormulaRemarkType
        ' Coalescing to an empty string keeps a Nothing key out of TryGetValue; text that is not a
        ' caption leaves the remark type unchanged.
        If dicRemarkType.TryGetValue(If(cboRemarkType.Text, ""), remarkType) Then _quantityItem.VertGxFormulaRemarkType = remarkType
        ' The grouping is saved even when the checkbox is off; SumByCustomGroup records whether it
        ' applies.
        _quantityItem.GroupLevel = list
        _quantityItem.SumByCustomGroup = chkSumByCustom.Checked
        ' Setting DialogResult closes the modal dialog with OK.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub sbtnCancel_Click(sender As Object, e As EventArgs) Handles sbtnCancel.Click
        ' Cancel writes nothing back to the item.
        Me.DialogResult = DialogResult.Cancel

    End Sub

End Class
End Namespace
