' Builds a checkable tree of the text parameters found on a set of Revit elements and their types,
' so the user can pick some of them. The constructor fills the item list from the elements, the
' Load handler binds and sorts it and re-checks any items already in ListCheckNode, and the OK
' handler rewrites ListCheckNode from the nodes now checked. ListCheckNode therefore works as both
' the input preselection and the output.
Imports RevitLibIxreVik.FrmAssistant
Imports ComponentFunctionLib
Imports Autodesk.Revit.DB
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Public Class ParametersSelectForm
    Private doc As Document
    Sub New(ByVal doc As Document, listElems As List(Of Element))

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.doc = doc
        LoadTreeData(listElems)
    End Sub

    ''' <summary>
    ''' Flat list of tree items, filled once in the constructor before the form loads and bound as
    ''' the tree's data source.
    ''' </summary>
    Private _listParams As New List(Of TreeNodeItem)
    ''' <summary>
    ''' Callers may fill this before the form loads to preselect items, matched by ID; after OK it
    ''' holds only the items the user checked.
    ''' </summary>
    Public ListCheckNode As New List(Of TreeNodeItem)
    Private Sub ParametersSelectForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Tag1 is "0" for type parameters and "1" for instance parameters, so this sort lists type
        ' parameters before instance ones.
        Dim listData = Me._listParams.OrderBy(Function(p) p.Tag1).ToList
        Me.treeParams.DataSource = listData
        Me.treeParams.ExpandAll()

        '获取需要检选的参数
        Me.treeParams.GetNodeList.ForEach(Function(n)
                                              Dim itemData As TreeNodeItem = Me.treeParams.GetDataRecordByNode(n)
                                              If ListCheckNode.Exists(Function(ci) ci.ID = itemData.ID) Then
                                                  n.Checked = True
                                              End If
                                          End Function)


    End Sub

    Private Sub LoadTreeData(listElems As List(Of Element))

        ' Single "全部" item added first; the OK handler skips top-level nodes, so this item never
        ' ends up in the result.
        Dim radNode As New TreeNodeItem(-1, -10, "全部", 0)
        _listParams.Add(radNode)

        Dim hstParamsCheck As New HashSet(Of String)

        For Each elem As Element In listElems

            ' If the element has no type, an empty ParameterSet is used below and only instance
            ' parameters are collected.
            Dim elemType As Element = doc.GetElement(elem.GetTypeId)

            '类型参数
            For Each objParam As Parameter In If(elemType IsNot Nothing, elemType.Parameters, New ParameterSet())
                ' Only string-stored parameters with a non-empty value are offered.
                If objParam.StorageType <> StorageType.String Then
                    Continue For
                End If
                If String.IsNullOrEmpty(objParam.AsString) Then
                    Continue For
                End If
                ' Display name is the parameter name plus a kind tag and its group label, e.g.
                ' "Mark [类型] [Identity Data]".
                Dim paramName As String = objParam.Definition.Name & " [类型]" & " [" & LabelUtils.GetLabelFor(objParam.Definition.ParameterGroup) & "]"

                ' A parameter is skipped if its ID is already listed or its display name was
                ' already added. For example, two elements sharing one type yield that type's
                ' parameters once.
                Dim isExist As Boolean = _listParams.Exists(Function(n) n.ID = objParam.Id.IntegerValue)
                If hstParamsCheck.Contains(paramName) OrElse isExist Then
                    Continue For
                End If
                Dim nodeParam As New TreeNodeItem(objParam.Id.IntegerValue, -1, paramName, 0)
                nodeParam.Tag = objParam.Definition.Name
                nodeParam.Tag1 = "0"
                _listParams.Add(nodeParam)
                hstParamsCheck.Add(paramName)
            Next

            '实例参数
            For Each objParam As Parameter In elem.Parameters
                If objParam.StorageType <> StorageType.String Then
                    Continue For
                End If
                If String.IsNullOrEmpty(objParam.AsString) Then
                    Continue For
                End If
                Dim paramName As String = objParam.Definition.Name & " [实例]" & " [" & LabelUtils.GetLabelFor(objParam.Definition.ParameterGroup) & "]"

                Dim isExist As Boolean = _listParams.Exists(Function(n) n.ID = objParam.Id.IntegerValue)
                If hstParamsCheck.Contains(paramName) OrElse isExist Then
                    Continue For
                End If
                Dim nodeParam As New TreeNodeItem(objParam.Id.IntegerValue, -1, paramName, 0)
                nodeParam.Tag = objParam.Definition.Name
                nodeParam.Tag1 = "1"
                _listParams.Add(nodeParam)

                hstParamsCheck.Add(paramName)
            Next

        Next


    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Cleared first so the preselection is replaced, not merged, with the current checks.
        ListCheckNode.Clear()

        Dim listNodeChecked As List(Of TreeListNode) = Me.treeParams.GetAllCheckedNodes
        For Each nodeChecked As TreeListNode In listNodeChecked
            ' Level 0 nodes are top-level items, such as the "全部" item, and are not returned.
            If nodeChecked.Level > 0 Then
                Dim nodeItem As TreeNodeItem = Me.treeParams.GetDataRecordByNode(nodeChecked)
                Me.ListCheckNode.Add(nodeItem)
            End If
        Next

        ' Setting DialogResult closes a modal form and tells the caller to read ListCheckNode.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub treeParams_AfterCheckNode(sender As Object, e As NodeEventArgs) Handles treeParams.AfterCheckNode

    End Sub
End Class
