' An editor control for the pipe connection settings held in a ConduitConnectModelA. A tree shows
' system types at the top level and pipe materials beneath them, and the grid lists the connect
' types of the selected material. SpecialType and ConduitConnect must be set before the grid's
' Load event, which calls LoadConduitConnectData to build the tree. The toolbar buttons add, copy,
' rename and delete materials, and each handler changes the model before the tree. The system type
' is always recovered by parsing the parent node's text, so system node texts must stay enum
' names.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Public Class ConduitConnectTypeEdit
    Private _showFullPipeConnectType As Boolean
    ''' <summary>
    ''' The model is edited in place. The toolbar and tree handlers call into it without a null
    ''' check, so it must be set before the user acts.
    ''' </summary>
    Private _conduitConnect As AzData.CalcParameter.ConduitConnectModelA
    Private _specialType As AzBase3D.AzSpecialityCategory

    ''' <summary>
    ''' Stores the reference as given. Changing it after Load does not rebuild the tree.
    ''' </summary>
    Public Property ConduitConnect As AzData.CalcParameter.ConduitConnectModelA
        Get
            If _conduitConnect IsNot Nothing Then
                Return _conduitConnect
            Else
                Return Nothing
            End If
        End Get
        Set(value As AzData.CalcParameter.ConduitConnectModelA)
            If value Is Nothing Then
                _conduitConnect = Nothing
            Else
                _conduitConnect = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read only by LoadConduitConnectData, where it chooses which system nodes are created.
    ''' </summary>
    Public Property SpecialType As AzBase3D.AzSpecialityCategory
        Get
            Return _specialType
        End Get
        Set(value As AzBase3D.AzSpecialityCategory)
            _specialType = value
        End Set
    End Property

    <Description("指示编辑器是否显示完整的管道连接方式。"), DefaultValue(False)>
    Public Property ShowFullPipeConnectType As Boolean
        Get
            Return _showFullPipeConnectType
        End Get
        Set(value As Boolean)
            ' Clearing first keeps repeated sets from duplicating entries. The five base types are
            ' always present; True gives eight items and False gives five.
            cboConnectType.Items.Clear()
            _showFullPipeConnectType = value
            cboConnectType.Items.AddRange({"螺纹连接", "热熔连接", "承插连接", "沟槽连接", "焊接连接"})
            If value Then
                cboConnectType.Items.AddRange({"丝扣连接", "卡压连接", "卡箍连接"})
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no model set, the tree stays empty.
    ''' </summary>
    Private Sub gcConduitConnectType_Load(sender As Object, e As EventArgs) Handles gcConduitConnectType.Load
        If ConduitConnect IsNot Nothing Then
            LoadConduitConnectData(ConduitConnect)
        End If

    End Sub

    Private Sub tsrBtnAddConduitConnect_Click(sender As Object, e As EventArgs) Handles tsrBtnAddConduitConnect.Click
        Dim sysNode As TreeNode = Nothing
        Dim systemType As AzBase3D.AzSystemType
        ' Works from either a system node or a material node. It assumes a node is selected and
        ' the tree is two levels deep.
        If tvwConduitConnect.SelectedNode.Level = 0 Then
            sysNode = tvwConduitConnect.SelectedNode
        Else
            sysNode = tvwConduitConnect.SelectedNode.Parent
        End If
        ' Enum.Parse throws if the node text is not an AzSystemType name.
        systemType = CType([Enum].Parse(GetType(AzBase3D.AzSystemType), sysNode.Text), Byte)
        Dim connectMaterail As AzData.CalcParameter.ConduitConnectMaterialA
        ' AddMaterial chooses the material name. The tree node then uses that same name, so the
        ' tree and the model agree before the user renames it.
        connectMaterail = ConduitConnect.AddMaterial(systemType)
        ConduitConnect.AddConnectType(systemType, connectMaterail.Material)
        tvwConduitConnect.SelectedNode = sysNode.Nodes.Add(connectMaterail.Material)
        ' Label editing is switched on only for this edit; AfterLabelEdit switches it off again.
        tvwConduitConnect.LabelEdit = True
        tvwConduitConnect.SelectedNode.BeginEdit()
    End Sub

    Private Sub tsrBtnDeleteConduitConnect_Click(sender As Object, e As EventArgs) Handles tsrBtnDeleteConduitConnect.Click
        Dim material As TreeNode = tvwConduitConnect.SelectedNode
        ' This button is enabled only on material nodes (see AfterSelect), so Parent is a system
        ' node.
        Dim systemType As AzBase3D.AzSystemType = CType([Enum].Parse(GetType(AzBase3D.AzSystemType), material.Parent.Text), Byte)
        Dim ret As DialogResult
        ret = MessageBox.Show(Me, "确定删除节点""" & material.Text & """及其所辖的所有管道连接方式？", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ret = Windows.Forms.DialogResult.Yes Then
            ' The tree node is removed only when the model reports success, so the tree never
            ' drops a material the model still holds.
            If ConduitConnect.RemoveMaterial(systemType, material.Text) Then
                material.Remove()
            Else
                MessageBox.Show(Me, "移除管道材质节点失败。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    Private Sub tsrBtnConduitConnectCopy_Click(sender As Object, e As EventArgs) Handles tsrBtnConduitConnectCopy.Click
        If tvwConduitConnect.SelectedNode.Level <> 1 Then
            Return
        End If
        Dim sysNode As TreeNode = tvwConduitConnect.SelectedNode.Parent
        Dim systemType As AzBase3D.AzSystemType = CType([Enum].Parse(GetType(AzBase3D.AzSystemType), sysNode.Text), Byte)
        Dim systemData As AzData.CalcParameter.ConduitConnectSystemA
        Dim modelData As AzData.CalcParameter.ConduitConnectMaterialA
        systemData = ConduitConnect.GetSystemData(systemType)
        modelData = ConduitConnect.GetMaterialData(systemType, tvwConduitConnect.SelectedNode.Text)
        Dim newModelName As String = tvwConduitConnect.SelectedNode.Text
        ' Loops until the system reports the name as unused. Trailing digits are incremented,
        ' otherwise "1" is appended: "PPR" becomes "PPR1", then "PPR2", and "PPR9" becomes
        ' "PPR10".
        Do While systemData.IsExitMaterialName(newModelName)
            Dim m As Match
            m = Regex.Match(newModelName, "\d{1,}$")
            If m.Success Then
                Dim num As Integer
                num = Integer.Parse(m.Groups(0).Value) + 1
                newModelName = newModelName.Remove(m.Index) & num.ToString
            Else
                newModelName = newModelName & "1"
            End If
        Loop

        Dim newModelData As New AzData.CalcParameter.ConduitConnectMaterialA
        ' idx ends one past the source's position, so the copy lands right after it. For a source
        ' at index 2, idx becomes 3. If no material matches, idx equals the count and the copy
        ' goes at the end.
        Dim idx As Integer = 0
        For Each p In systemData.MaterialItem
            idx += 1
            If p.Material = modelData.Material Then
                Exit For
            End If
        Next
        systemData.MaterialItem.Insert(idx, newModelData)
        newModelData.Material = newModelName
        ' Each connect type is a new ConduitConnectTypeDataA filled by CopyFrom, so the two
        ' materials do not share entry objects.
        For Each p In modelData.ConnectTypeItem
            Dim q As New AzData.CalcParameter.ConduitConnectTypeDataA
            q.CopyFrom(p)
            newModelData.ConnectTypeItem.Add(q)
        Next
        ' Inserting at Index + 1 mirrors the model position chosen above.
        tvwConduitConnect.SelectedNode = sysNode.Nodes.Insert(tvwConduitConnect.SelectedNode.Index + 1, newModelData.Material)
        tvwConduitConnect.LabelEdit = True
        tvwConduitConnect.SelectedNode.BeginEdit()
    End Sub

    Private Sub tsrBtnConduitConnectRename_Click(sender As Object, e As EventArgs) Handles tsrBtnConduitConnectRename.Click
        tvwConduitConnect.LabelEdit = True
        tvwConduitConnect.SelectedNode.BeginEdit()
    End Sub

    Private Sub tvwConduitConnect_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwConduitConnect.AfterSelect
        ' System nodes disable the material-only buttons and leave the grid bound to its previous
        ' source. The add button stays enabled on every node.
        If e.Node.Level = 0 Then
            tsrBtnDeleteConduitConnect.Enabled = False
            tsrBtnConduitConnectRename.Enabled = False
            tsrBtnConduitConnectCopy.Enabled = False
        Else
            tsrBtnDeleteConduitConnect.Enabled = True
            tsrBtnConduitConnectRename.Enabled = True
            tsrBtnConduitConnectCopy.Enabled = True
            Dim systemType As AzBase3D.AzSystemType = CType([Enum].Parse(GetType(AzBase3D.AzSystemType), e.Node.Parent.Text), Byte)
            gcConduitConnectType.DataSource = ConduitConnect.GetConnectTypes(systemType, e.Node.Text)
        End If
    End Sub

    Private Sub tvwConduitConnect_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles tvwConduitConnect.AfterLabelEdit
        Dim bExitMaterialName As Boolean
        Dim label As String
        ' A null label means the edit ended without a change, and system nodes (no parent) cannot
        ' be renamed.
        If e.Label Is Nothing Then
        ElseIf e.Node.Parent Is Nothing Then
        ElseIf e.Label.Trim.Length = 0 Then
            MessageBox.Show("管道材质名称不能为空。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            bExitMaterialName = False
            ' Names are trimmed and upper-cased before comparing and storing, so "ppr " becomes
            ' "PPR". The scan includes the edited node itself, so re-entering its own name in any
            ' case is reported as already existing.
            label = UCase(e.Label.Trim)
            For Each p As TreeNode In e.Node.Parent.Nodes
                Dim s As String = UCase(p.Text)
                If UCase(p.Text) = label Then
                    bExitMaterialName = True
                    Exit For
                End If
            Next
            If bExitMaterialName Then
                MessageBox.Show("管道材质""" & label & """已存在。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Else
                Dim systemType As AzBase3D.AzSystemType = CType([Enum].Parse(GetType(AzBase3D.AzSystemType), e.Node.Parent.Text), Byte)
                If ConduitConnect.ModifyMaterialName(systemType, e.Node.Text, label) Then
                    e.Node.Text = label
                End If
            End If
        End If
        ' The edit is always cancelled. The label changes only through the assignment above, after
        ' the model accepts the name, so a rejected name leaves the old text in place.
        e.CancelEdit = True
        tvwConduitConnect.LabelEdit = False
    End Sub

    ''' <summary>
    ''' The tree is rebuilt from scratch, with the 未定义 node always first. Model systems that have no
    ''' node for the current SpecialType are skipped and never shown.
    ''' </summary>
    Private Sub LoadConduitConnectData(conduitConnectModel As AzData.CalcParameter.ConduitConnectModelA)
        tvwConduitConnect.Nodes.Clear()
        Dim nodeSys As New Dictionary(Of String, TreeNode)
        nodeSys.Add(AzBase3D.AzSystemType.未定义.ToString, tvwConduitConnect.Nodes.Add(AzBase3D.AzSystemType.未定义.ToString))
        '初始化专业类型的管道系统
        If SpecialType = AzBase3D.AzSpecialityCategory.水暖工程 Then
            Dim systemTypes As String() = [Enum].GetNames(GetType(AzBase3D.PlumbingSystem))
            For Each s As String In systemTypes
                nodeSys.Add(s, tvwConduitConnect.Nodes.Add(s))
            Next

        ElseIf SpecialType = AzBase3D.AzSpecialityCategory.通风空调 Then
            For Each sysType In AzBase3D.ComponentMethod.GetSystemTypes(AzBase3D.AzSpecialityType.空调水)
                nodeSys.Add(sysType.ToString, tvwConduitConnect.Nodes.Add(sysType.ToString))
            Next
        End If
        '初始化各个管道系统的管道材质
        For Each sysData As AzData.CalcParameter.ConduitConnectSystemA In conduitConnectModel.Items
            If nodeSys.ContainsKey(sysData.SystemType.ToString) Then
                Dim nodeSysType As TreeNode = nodeSys(sysData.SystemType.ToString)
                For Each mtlData As AzData.CalcParameter.ConduitConnectMaterialA In sysData.MaterialItem
                    nodeSysType.Nodes.Add(mtlData.Material)
                Next
            End If

        Next
        tvwConduitConnect.ExpandAll()
        ' Selecting the first system node fires AfterSelect, which disables the material buttons
        ' until a material is chosen.
        tvwConduitConnect.SelectedNode = tvwConduitConnect.Nodes(0)

    End Sub

End Class
