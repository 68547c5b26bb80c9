' Lets the user build, for each component type, a format string made of bracketed property names,
' and saves it into the project document's PropertyNameSetting dictionary. Load builds a tree of
' disciplines and their component types from the configuration and caches each type's default
' format. Selecting a type fills the grid with its visible properties and shows the format to
' edit. Edits are held in _dicChangeData when the text box loses focus, and resets queue names in
' _lisRemoveData. The document changes only when OK applies the removals and then the edits, so
' Cancel discards both.
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.AzData
Imports AZCommInit
Imports RaldaZa.NetExtension
Imports DevExpress.XtraEditors
Imports RaldaZa.PeltaTia
Imports RaldaZa.AzPropertyOperation
Imports DevExpress.XtraGrid.Views.Grid

Public Class PropertyNameSettingFrom
    Private _azXmlConfig3DObj As AzXmlConfig3D                  '当前项目的Xml格式数据
    Private _lisPropertyFormal As List(Of ClassProertyFormat)     '属性格式数据集合
    Private _dicSpeciality As New Dictionary(Of String, List(Of ClassProertyFormat))    'key 为专业名 value为专业下所有的属性名称格式
    ''' <summary>
    ''' Filled once at load with the first format item of each configured type, and used as the
    ''' fallback when a type has no edit and no stored setting.
    ''' </summary>
    Private _dicComponentFormat As New Dictionary(Of String, String)      'key 为构件类型 value为当前属性格式字符串      
    ''' <summary>
    ''' Pending edits, keyed by component type name. They take precedence over stored and default
    ''' formats and are copied into the project document on OK.
    ''' </summary>
    Private _dicChangeData As New Dictionary(Of String, String) 'key 为构件类型 value为当前属性格式字符串
    ''' <summary>
    ''' Component type names whose stored setting is removed on OK.
    ''' </summary>
    Private _lisRemoveData As New List(Of String)
    ''' <summary>
    ''' Its PropertyNameSetting dictionary is read for display here and changed only in btnOk_Click.
    ''' </summary>
    Private ReadOnly _prodoc As ProjectDocument3D
    Private Class PropertyTableData
        Public Property PropertyName As String
    End Class

    Private Sub PropertyNameSetting_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        _azXmlConfig3DObj = CommInit.AzXmlConfig3D

        For Each property3DTypeFormat_Temp As ClassProertyFormat In _azXmlConfig3DObj.CptTypePrerytFormatList
            ' Only the first entry of each type's format list is used, and Dictionary.Add throws
            ' if two configured types share a name.
            _dicComponentFormat.Add(property3DTypeFormat_Temp.Name, property3DTypeFormat_Temp.ClassProertyFormatItemtList(0).Format)
        Next
        tvwComponentType.Nodes.Clear()
        For Each temp As SpecialtyItem In CommInit.AzXmlConfig3D.SpecialtysByCptTypeList
            Dim tempTreeNode As TreeNode = tvwComponentType.Nodes.Add(temp.Name, temp.Name)
            For Each itemTemp As ClassificationItem In temp.ClassificationItemList
                tempTreeNode.Nodes.Add(itemTemp.Name, itemTemp.Name)
                Dim cptinfo As ParamType = CommInit.AzXmlConfig3D.GetCPTType(itemTemp.Name)
                If cptinfo Is Nothing Then
                    Continue For
                End If
                Dim specityaltyStr As String = cptinfo.Speciality
            Next
        Next
        ' Setting SelectedNode raises AfterSelect, which fills the grid and text box. This needs
        ' at least one discipline that has at least one type.
        tvwComponentType.SelectedNode = tvwComponentType.Nodes(0).Nodes(0)
        tvwComponentType.ExpandAll()
        tvwComponentType.SelectedNode.BackColor = Color.DodgerBlue
    End Sub

    Public Sub New(ByVal _prodoc As ProjectDocument3D)
        Me._prodoc = _prodoc
        ' 此调用是设计器所必需的。
        InitializeComponent()
    End Sub

#Region "树操作"
    Private Sub tvwComponentType_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvwComponentType.AfterSelect
        rtbDisplayValue.Text = ""
        Dim currentTree As TreeNode = tvwComponentType.SelectedNode
        ' Discipline nodes carry no format, so selection moves to their first type, and
        ' AfterSelect runs again for that child.
        If currentTree.Level = 0 Then
            tvwComponentType.SelectedNode = currentTree.Nodes(0)
            Exit Sub
        End If
        Dim cptinfo As ParamType = CommInit.AzXmlConfig3D.GetCPTType(currentTree.Name)
        Dim propertyData As New List(Of PropertyTableData)()
        If cptinfo IsNot Nothing Then
        For Each temp As ParamProperty In cptinfo.ParamPropertyList
            ' IsShow is compared as text, so a property appears in the grid only when its value is
            ' exactly "True".
            If temp.IsShow = "True" Then
                Dim PropertyData_Temp As New PropertyTableData() With {.PropertyName = temp.Name}
                propertyData.Add(PropertyData_Temp)
            End If
        Next
        End If
        gcPropertyName.DataSource = propertyData


        ' Precedence when showing a format: an edit made in this dialog, then the setting stored in
        ' the project document, then the configured default, else "无属性格式".
        If _dicChangeData.ContainsKey(currentTree.Name) Then
            rtbDisplayValue.Text = _dicChangeData(currentTree.Name)
        Else
            If _prodoc.PropertyNameSetting.ContainsKey(currentTree.Name) AndAlso Not _lisRemoveData.Contains(currentTree.Name) Then
                rtbDisplayValue.Text = _prodoc.PropertyNameSetting(currentTree.Name)
            Else
                If _dicComponentFormat.ContainsKey(currentTree.Name) Then
                    rtbDisplayValue.Text = _dicComponentFormat(currentTree.Name)
                Else
                    rtbDisplayValue.Text = "无属性格式"
                End If
            End If
        End If
    End Sub

#End Region

    Private Sub gvwPropertyName_DoubleClick(sender As System.Object, e As System.EventArgs) Handles gvwPropertyName.DoubleClick
        Dim cptNameSetStr As String = rtbDisplayValue.Text
        Dim data As PropertyTableData = DirectCast(gvwPropertyName.GetFocusedRow(), PropertyTableData)
        If data Is Nothing Then
            Exit Sub
        End If
        Dim paramProperty As String = data.PropertyName
        ' With the caret at 0 the property is appended and the caret goes to the end. For example,
        ' "A" plus "H" gives "A[H]" with the caret at 4. Otherwise it is inserted at the caret.
        If rtbDisplayValue.SelectionStart = 0 Then
            cptNameSetStr = cptNameSetStr + "[" + paramProperty + "]"
            rtbDisplayValue.Text = cptNameSetStr
            rtbDisplayValue.Focus()
            rtbDisplayValue.SelectionStart = cptNameSetStr.Length
        Else
            cptNameSetStr = cptNameSetStr.Insert(rtbDisplayValue.SelectionStart, "[" + paramProperty + "]")
            ' The caret is read before Text is reassigned, because replacing the text resets the
            ' selection. For example, "AB" with the caret at 1 plus "H" gives "A[H]B", and the
            ' caret is set to 1+1+2=4, just after "]".
            Dim cursorIndex = rtbDisplayValue.SelectionStart
            rtbDisplayValue.Text = cptNameSetStr
            rtbDisplayValue.Focus()
            rtbDisplayValue.SelectionStart = cursorIndex + paramProperty.Length + 2
        End If
    End Sub

    Private Sub btnExpand_Click(sender As System.Object, e As System.EventArgs) Handles btnExpand.Click
        tvwComponentType.ExpandAll()
    End Sub

    Private Sub btnShrink_Click(sender As System.Object, e As System.EventArgs) Handles btnShrink.Click
        tvwComponentType.CollapseAll()
    End Sub

    '重置按钮事件
    Private Sub btnReSetCur_Click(sender As System.Object, e As System.EventArgs) Handles btnReSetCur.Click
        Dim selectTreeNode As TreeNode = tvwComponentType.SelectedNode
        If selectTreeNode Is Nothing Then
            Exit Sub
        End If
        If selectTreeNode.Level = 0 Then
            ' A discipline node resets every configured type under it after the user confirms. The
            ' text box is left unchanged in this branch.
            Dim msgResult = MessageBox.Show(Me, "确定是否将改专业的构件属性名设置为默认？", "属性设置", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If msgResult <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
            For Each specialtyItemTemp As SpecialtyItem In CommInit.AzXmlConfig3D.SpecialtysByCptTypeList
                If specialtyItemTemp.Name <> selectTreeNode.Name Then
                    Continue For
                Else
                    For Each classificationItemTemp As ClassificationItem In specialtyItemTemp.ClassificationItemList
                        Dim cptinfo As ParamType = CommInit.AzXmlConfig3D.GetCPTType(classificationItemTemp.Name)
                        If cptinfo Is Nothing Then
                            Continue For
                        Else
                            ' The same name can be queued more than once, and btnOk_Click's
                            ' ContainsKey check makes repeats harmless.
                            If _prodoc.PropertyNameSetting.ContainsKey(classificationItemTemp.Name) Then
                                ' A discipline reset marks stored settings for removal, which
                                ' takes effect only when OK is pressed.
                                _lisRemoveData.Add(classificationItemTemp.Name)
                            End If
                            If _dicChangeData.ContainsKey(classificationItemTemp.Name) Then
                                _dicChangeData.Remove(classificationItemTemp.Name)
                            End If
                        End If
                    Next
                    ' Only the first discipline whose name matches the node is processed.
                    Exit For
                End If
            Next
        Else
            Dim cptinfo As ParamType = CommInit.AzXmlConfig3D.GetCPTType(selectTreeNode.Name)
            If _prodoc.PropertyNameSetting.ContainsKey(selectTreeNode.Name) Then
                ' The stored setting is removed when OK is pressed, and the
                ' configured default is shown again.
                _lisRemoveData.Add(selectTreeNode.Name)
            End If
            ' LostFocus runs before this click and stores the box text as an edit, so removing it
            ' here is what stops the reset from being overwritten on OK.
            If _dicChangeData.ContainsKey(selectTreeNode.Name) Then
                _dicChangeData.Remove(selectTreeNode.Name)
            End If
            If _dicComponentFormat.ContainsKey(selectTreeNode.Name) Then
                rtbDisplayValue.Text = _dicComponentFormat(selectTreeNode.Name)
            Else
                rtbDisplayValue.Text = "无属性格式"
            End If
        End If

    End Sub
    '重置所有按钮事件
    Private Sub btnReSetAll_Click(sender As System.Object, e As System.EventArgs) Handles btnReSetAll.Click
        ' The tree is rebuilt from configuration while every type with a stored setting is queued
        ' for removal.
        tvwComponentType.Nodes.Clear()
        For Each temp As SpecialtyItem In CommInit.AzXmlConfig3D.SpecialtysByCptTypeList
            Dim tempTreeNode As TreeNode = tvwComponentType.Nodes.Add(temp.Name, temp.Name)
            For Each itemTemp As ClassificationItem In temp.ClassificationItemList
                If _prodoc.PropertyNameSetting.ContainsKey(itemTemp.Name) Then
                    ' Every listed type loses its stored setting in the project document on OK,
                    ' and pending edits are cleared below.
                    _lisRemoveData.Add(itemTemp.Name)
                End If
                tempTreeNode.Nodes.Add(itemTemp.Name, itemTemp.Name)
                Dim cptinfo As ParamType = CommInit.AzXmlConfig3D.GetCPTType(itemTemp.Name)
                If cptinfo Is Nothing Then
                    Continue For
                End If
                Dim specityaltyStr As String = cptinfo.Speciality
            Next
        Next
        ' Clearing happens after the loop and after the LostFocus that preceded the click, so any
        ' edit captured from the text box is discarded as well.
        _dicChangeData.Clear()
        ' Selecting the discipline node makes AfterSelect move to its first type, which now shows
        ' its default format, or "无属性格式" if it has none.
        tvwComponentType.SelectedNode = tvwComponentType.Nodes(0)
        tvwComponentType.SelectedNode.Expand()
        tvwComponentType.SelectedNode.BackColor = Color.DodgerBlue
    End Sub
    '保存按钮事件
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        ' Removals run before edits, so a type that was reset and then edited again keeps its new
        ' edit.
        For Each removeName As String In _lisRemoveData
            If _prodoc.PropertyNameSetting.ContainsKey(removeName) Then
                _prodoc.PropertyNameSetting.Remove(removeName)
            End If
        Next
        For Each keyvalue As KeyValuePair(Of String, String) In _dicChangeData
            ' Removing the key and then adding it replaces any stored value, so Add cannot throw
            ' on an existing key.
            If _prodoc.PropertyNameSetting.ContainsKey(keyvalue.Key) Then
                _prodoc.PropertyNameSetting.Remove(keyvalue.Key)
            End If
            _prodoc.PropertyNameSetting.Add(keyvalue.Key, keyvalue.Value)
        Next
        ' Setting DialogResult closes the modal dialog and reports OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    '取消按钮事件
    Private Sub btnCannel_Click(sender As System.Object, e As System.EventArgs) Handles btnCannel.Click
        ' Pending edits and removals are dropped, and the project document is untouched.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every time the box loses focus its text is recorded as the pending edit for the selected
    ''' type, even if it is unchanged. It then outranks the stored setting.
    ''' </summary>
    Private Sub rtbDisplayValue_LostFocus(sender As System.Object, e As System.EventArgs) Handles rtbDisplayValue.LostFocus
        Dim CurrentTreeNode As TreeNode = tvwComponentType.SelectedNode
        If CurrentTreeNode Is Nothing Then
            Exit Sub
        End If
        Dim TypeName As String = CurrentTreeNode.Name
        Dim forMat As String = rtbDisplayValue.Text
        ' The placeholder shown for types without a format is never saved as a format.
        If forMat = "无属性格式" Then
            Exit Sub
        End If

        If _dicChangeData.ContainsKey(TypeName) Then
            _dicChangeData.Remove(TypeName)
        End If
        _dicChangeData.Add(TypeName, forMat)
    End Sub
End Class
