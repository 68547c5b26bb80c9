''' <summary>
''' Keeps an in-memory tree of named nodes, where each node holds links to its parent and children,
''' and a TreeNodeManage registry maps integer ids to nodes. Creating a node asks the registry for
''' the smallest free id and registers the node there. The registry subscribes to each node's
''' AfterRemoveNode event, so removed nodes drop out of the map. Parent id and level are worked out
''' by walking parent links on every read. Sibling order is a stored index set to one more than the
''' highest index among the current siblings.
''' </summary>
Public Class TreeNodeData
	Implements IComparable(Of TreeNodeData)
    ''' <summary>
    ''' The registry handles this event to drop the sender's id, so the sender must still carry its
    ''' id when it is raised.
    ''' </summary>
    Friend Event AfterRemoveNode(sender As Object, e As EventArgs)
    Private _childrenList As List(Of TreeNodeData)								                        '子节点列表
	Private _nodeManage As TreeNodeManage
    Private _id As Integer																				'节点自身的Id
    Private _parentId As Integer = -1
    <ComponentModel.Browsable(True)>
    Public ReadOnly Property Id() As Integer
        Get
            Return _id
        End Get
    End Property										
	<ComponentModel.Browsable(True)>
    Public ReadOnly Property ParentId As Integer											'父节点Id
        Get
            ' A root node reports -1 rather than a real id.
            If Parent IsNot Nothing Then
                _parentId = Parent.Id
            Else
                _parentId = -1
            End If
            Return _parentId
        End Get
    End Property
	Private _parent As TreeNodeData = Nothing
	<ComponentModel.Browsable(False)>
	Public ReadOnly Property Parent() As TreeNodeData														'父节点
		Get
			Return _parent
		End Get
	End Property
	Private _level As Integer = 1	' 节点级别
	<ComponentModel.Browsable(False)>
	Public ReadOnly Property Level As Integer
		Get
			' Walks up the parent links on each read: a root is level 1, and a grandchild of a
			' root is level 3.
			If Parent IsNot Nothing Then
				_level = Parent.Level + 1
			Else
				_level = 1
			End If
			Return _level
		End Get
	End Property

	Private _indexOfSiblings As Integer			' 节点在兄弟节点中的顺序
    <ComponentModel.Browsable(False)>
    Public Property IndexOfSiblings As Integer
		Get
			Return _indexOfSiblings
		End Get
		Set(value As Integer)
			_indexOfSiblings = value
		End Set
	End Property
	<ComponentModel.Browsable(False)>
	Public ReadOnly Property HasChild As Boolean													' true子节点数量大于0，否则false
		Get
			Return _childrenList IsNot Nothing AndAlso _childrenList.Count > 0
		End Get
	End Property
	Private _name As String = "节点"              	'节点的name
    Public Property Name As String
		Get
			Return _name
		End Get
		Set(value As String)
			_name = value
		End Set
	End Property
	<ComponentModel.Browsable(False)>
	Public ReadOnly Property ChildrenList As List(Of TreeNodeData)										'子节点列表
		Get
			Return _childrenList
		End Get
	End Property
	Private _otherData As Object
	<ComponentModel.Browsable(False)>
	Public Property OtherData As Object			 				      		'其他数据，可根据实际需求添加
		Get
			Return _otherData
		End Get
		Set(value As Object)
			_otherData = value
		End Set
	End Property
	Public Sub New(nodeManage As TreeNodeManage,
				nodeName As String)
		_name = nodeName
		_nodeManage = nodeManage
		_id = nodeManage.GetNextById '得到最大id，作为本节点id。
		' This node has no children yet, so this always yields 1 here; AddChildren later
		' overwrites it when the node gets a parent.
		_indexOfSiblings = GetNextByIndexOfSiblingsId()   '得到未来的兄弟节点顺序，作为本节点顺序。
		nodeManage.AddData(Me)
	End Sub
	Public Sub New(nodeManage As TreeNodeManage,
				nodeName As String,
				parentNode As TreeNodeData)
		_name = nodeName
		_parent = parentNode
		' The parent link and sibling index are set here, before the id is assigned on the next
		' line.
		parentNode.AddChildren(Me)
		_id = nodeManage.GetNextById '得到最大id，作为本节点id。
		_nodeManage = nodeManage
		nodeManage.AddData(Me)
	End Sub

	'做为子节点，添加到当前节点下。
	Public Overridable Function AddChildren(nodeName As String) As TreeNodeData
		If _childrenList Is Nothing Then
			_childrenList = New List(Of TreeNodeData)
		End If
		' The first constructor gives the new node an id and registers it; AddChildren then
		' attaches it under this node.
		Dim tempNode = New TreeNodeData(_nodeManage, nodeName)
		AddChildren(tempNode)
		Return tempNode
	End Function
	Protected Overridable Sub AddChildren(node As TreeNodeData)
		If node.Equals(Me) Then
			Throw New Exception("不能将自身添加为自身的子节点")
		End If
		' Takes the next index among this node's current children, so the new child sorts after
		' existing ones by index.
		node._indexOfSiblings = GetNextByIndexOfSiblingsId()
		node._parent = Me
		If _childrenList Is Nothing Then
			_childrenList = New List(Of TreeNodeData)
		End If
		_childrenList.Add(node)
	End Sub
	Friend Function GetNextByIndexOfSiblingsId() As Integer
		Dim childId As Integer = 1
		If ChildrenList IsNot Nothing AndAlso ChildrenList.Count > 0 Then
			' Example: children with indexes 1 and 3 give 4; no children gives 1.
			childId = ChildrenList.Max(Function(x) x.IndexOfSiblings) + 1
		End If
		Return childId
	End Function

	' 子节点排序
	Public Sub ChildListSort()
        _childrenList.Sort()
    End Sub

	'删除本节点，recurs为true时连同子孙一块删除，false会把子节点交给父节点管理
	Public Overridable Sub Remove(Optional recurs As Boolean = False)
		If recurs Then
			RemoveChildData()
		Else
			If HasChild Then
				' Each child is appended under the grandparent and gets a fresh index after the
				' grandparent's existing children.
				If Parent IsNot Nothing Then
                    For Each tempData As TreeNodeData In _childrenList
						_parent.AddChildren(tempData)
					Next
					_childrenList.Clear()
				Else
					For Each tempData As TreeNodeData In _childrenList
						tempData._parent = Nothing
					Next
					_childrenList.Clear()
				End If
			End If
		End If
		' This is raised while _id still holds the real id, because the registry handler removes
		' by Id; zeroing first would target key 0.
		RaiseEvent AfterRemoveNode(Me, New EventArgs())
		If Parent IsNot Nothing Then
			_parent._childrenList.Remove(Me)
			_parent = Nothing
			' Only a node with a parent has its id zeroed; a removed root keeps its id.
			_id = 0
		End If
	End Sub

	' 递归的移除节点自身和节点子孙
	Private Sub RemoveChildData()
		If _childrenList Is Nothing Then Exit Sub
        ' The walk is depth-first, so grandchildren are unregistered before their parent; the
        ' child lists themselves are not cleared.
        For Each tempData As TreeNodeData In _childrenList
			tempData.RemoveChildData()
			' The child is passed as sender, so the registry removes the child's id even though
			' this node raises the event.
			RaiseEvent AfterRemoveNode(tempData, New EventArgs())
			tempData._id = 0
			tempData._nodeManage = Nothing
		Next
	End Sub

	'添加父节点
	Public Overridable Function AddParent(nodeName As String) As TreeNodeData
		' The new node takes this node's place under its old parent, if any, and this node becomes its last child.
		Dim tempNode = New TreeNodeData(_nodeManage, nodeName)
		' The node is detached from the old parent first, so that re-adding the new node there
		' gives it a fresh sibling index.
		Dim oldParent As TreeNodeData = _parent
		If oldParent IsNot Nothing Then
			oldParent._childrenList.Remove(Me)
		End If
		tempNode.AddChildren(Me)
		_parent = tempNode
		If oldParent IsNot Nothing Then
			oldParent.AddChildren(tempNode)
		End If
		Return tempNode
	End Function

	Public Function CompareTo(other As TreeNodeData) As Integer Implements IComparable(Of TreeNodeData).CompareTo
		' Names are compared with String.CompareTo, which is culture-sensitive; this is the order
		' ChildListSort uses.
		Return Me._name.CompareTo(other._name)
	End Function

End Class
Public Class TreeNodeManage
	Private ReadOnly dicNodeData As Dictionary(Of Integer, TreeNodeData)
	Public Sub New()
		dicNodeData = New Dictionary(Of Integer, TreeNodeData)
	End Sub
	'返回当前可用的Id(未被用过的)
	Public Overridable Function GetNextById() As Integer
		Dim _nextId As Integer = 0
		If dicNodeData.Count = 0 Then
			_nextId = 1
		Else
			Dim i As Integer = 1
			' This finds the smallest positive id not in use, so freed ids are reused. Example:
			' ids 1, 2 and 4 give 3.
			While dicNodeData.ContainsKey(i)
				i += 1
			End While
			_nextId = i
		End If
		Return _nextId
	End Function
	' 返回节点管理器中所有数据的列表
	Public Function GetAllData() As List(Of TreeNodeData)
		' The result is a new list, so callers can change it without affecting the registry.
		Dim dataList As New List(Of TreeNodeData)
        For Each tempData As TreeNodeData In dicNodeData.Values
            dataList.Add(tempData)
        Next
		Return dataList
	End Function

	' 指定节点Id的节点在管理器中是否存在
	Public Function IsTreeNodeExist(id As Integer) As Boolean
		Return dicNodeData.ContainsKey(id)
	End Function

	' 返回指定Id的节点数据
	Public Overridable Function GetTreeNodeById(id As Integer) As TreeNodeData
		Dim node As TreeNodeData = Nothing
		If dicNodeData.ContainsKey(id) Then
			node = dicNodeData(id)
		End If
		Return node
	End Function

	' 将节点数据添加到节点管理器中
	Friend Sub AddData(node As TreeNodeData)
		' A duplicate id throws before the node is stored or subscribed.
		If dicNodeData.ContainsKey(node.Id) Then
			Throw New Exception("添加节点到见到管理器失败：存在相同Id的节点")
		End If
		dicNodeData.Add(node.Id, node)
		' The handler removes the node's entry and unsubscribes itself, so a node is tracked only
		' until its removal event fires.
		AddHandler node.AfterRemoveNode, AddressOf TreeData_AfterRemoveNode
	End Sub

	Private Sub TreeData_AfterRemoveNode(sender As Object, eventArgs As EventArgs)
		Dim node As TreeNodeData = DirectCast(sender, TreeNodeData)
		dicNodeData.Remove(node.Id)
		RemoveHandler node.AfterRemoveNode, AddressOf TreeData_AfterRemoveNode
	End Sub
End Class
