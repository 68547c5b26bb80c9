' A user control that shows specialty names and their classification names as a tree in tvwClass.
' Assigning DataList stores the list and rebuilds the tree at once, using IsShowRootNode and
' RootName as they stand at that moment, so set those two first. TreeControl exposes the same
' TreeView to outside handlers.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports RaldaZa.Az3D.Base
Imports ProjectXmlAndImge

Public Class ComponentTypeTreeCControl
	Public Sub New()


		' 此调用是 Windows 窗体设计器所必需的。
		InitializeComponent()

		' TreeControl refers to the designer's own TreeView, so WithEvents handlers attached
		' through it receive the tree's real events.
		TreeControl = tvwClass
	End Sub

	<Description("是否显示根节点"), Browsable(True), Category("自定义")> _
	Public Property IsShowRootNode As Boolean

    ''' <summary>
    ''' Default caption for the root node; it is read only while LoadData builds the tree.
    ''' </summary>
    Private _RootName As String = "专业"

    <Description("根节点名称"), Browsable(True), Category("自定义")> _
    Public Property RootName As String
        Get
            Return _RootName
        End Get
        Set(value As String)
            _RootName = value
        End Set
    End Property


    Public Sub ExpandAll()
        tvwClass.ExpandAll()
    End Sub

    <Browsable(False)> _
	Property DataList As List(Of SpecialtyItem)
		Get
			Return _DataList
		End Get
		Set(value As List(Of SpecialtyItem))
			' Changing IsShowRootNode or RootName later, or editing this list in place, does not
			' redraw anything until DataList is assigned again.
			_DataList = value
			LoadData(value)
		End Set
	End Property
	Private _DataList As List(Of SpecialtyItem)

	Private Sub LoadData(list As List(Of SpecialtyItem))
		' The tree is cleared before the null check, so assigning Nothing leaves an empty tree.
		tvwClass.Nodes.Clear()

		If list Is Nothing Then
			Return
		End If

		' With a root, two specialties with three classifications each give 1 root, 2 children and
		' 6 grandchildren; without one, the specialties become the top-level nodes.
		If _IsShowRootNode Then
			Dim rootNode As New TreeNode(_RootName)
			tvwClass.Nodes.Add(rootNode)

			For Each item As SpecialtyItem In list
				Dim specialtyNode As New TreeNode(item.name)
				' Nodes(0) is the root just added, because the collection was cleared at the
				' start.
				tvwClass.Nodes(0).Nodes.Add(specialtyNode)
				' Each item's ClassificationItemList must not be Nothing, since it is enumerated
				' without a check.
				For Each cItem As ClassificationItem In item.ClassificationItemList
					specialtyNode.Nodes.Add(cItem.name)
				Next
			Next

		Else
			For Each item As SpecialtyItem In list
				Dim specialtyNode As New TreeNode(item.name)
				tvwClass.Nodes.Add(specialtyNode)
				For Each cItem As ClassificationItem In item.ClassificationItemList
					specialtyNode.Nodes.Add(cItem.name)
				Next
			Next
		End If
	End Sub

	Public ReadOnly Property SelectedNode() As TreeNode
        Get
            Return tvwClass.SelectedNode
        End Get
	End Property

	Public WithEvents TreeControl As TreeView

	Private Sub tvwClass_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvwClass.AfterSelect
		If tvwClass.SelectedNode Is Nothing Then Return
		' Only the newly selected node is set to white; nodes coloured earlier keep their colour.
		tvwClass.SelectedNode.BackColor = System.Drawing.Color.White
	End Sub
End Class
