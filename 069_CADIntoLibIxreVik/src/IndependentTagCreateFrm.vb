' Shows a DevExpress tree of tag categories whose check changes create independent tags in Revit
' through an external event handler. On load it decrypts icon images from the Resources folder
' beside the assembly and numbers node icons in tree order. It then re-checks the names saved in
' the shared isCheckStr at the previous close. A check change syncs the node's children and
' parent, then hands this form and the event args to m_RevitHandler. ChangeModel takes such args
' and passes the affected display names and the check state to CreateIndependentTag. On closing,
' the checked names are saved again, and closing is refused while an event is running.
Imports Autodesk.Revit.UI.Selection
Imports System.IO
Imports System.Reflection
Imports FuncIxreVik
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports ProjectXmlAndImge
Imports ComponentFunctionLib.TagCreateClass

''' <summary>
''' 独立标记
''' </summary>
''' <remarks></remarks>
Public Class IndependentTagCreateFrm
	Implements BaseFormInterFace, IModelChangeUpdata
	''' <summary>
	''' Images are added in this order and the load loop gives out indexes parent first, then its
	''' children, so the order must match the tree's node order; a repeated name loads its image
	''' twice so each node keeps its own index.
	''' </summary>
	Private IconList As New List(Of String) From {"名称标记1", "独立基础1", "墙1", "墙1", "柱1", "梁1", "板1", "门1", "窗1"}
	''' <summary>
	''' Shared, so the checked names outlive the form and are restored the next time it opens.
	''' </summary>
	Public Shared isCheckStr As List(Of String) = Nothing
	Public ReadOnly Property ClassName As String Implements BaseFormInterFace.ClassName
		Get
			Return "标记"
		End Get
	End Property

	''' <summary>
	''' Shared across form instances and passed on every CreateIndependentTag call.
	''' </summary>
	Public Shared createElemNameList As New List(Of ElementId)

	Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel
		' Does nothing unless the handler reports a change for the active view.
		If Not m_Handler.IsViewChange(m_doc.ActiveView) Then Return
		Dim elelList As New List(Of Element)
		Dim tagList As New List(Of String)
		' obj must be NodeEventArgs; any other type makes CType throw InvalidCastException.
		Dim e As DevExpress.XtraTreeList.NodeEventArgs = CType(obj, DevExpress.XtraTreeList.NodeEventArgs)
		' A parent node sends every child's name with the parent's check state; a leaf sends only
		' its own name.
		If e.Node.Nodes IsNot Nothing AndAlso e.Node.Nodes.Count > 0 Then
			For Each tn As DevExpress.XtraTreeList.Nodes.TreeListNode In e.Node.Nodes
				Dim DispNamestr As String = tn.GetDisplayText(Me.TreeListColumn1)
				tagList.Add(DispNamestr)
			Next
			CreateIndependentTag(e.Node.Checked, tagList, createElemNameList, Nothing)
		Else
			Dim DispNamestr As String = e.Node.GetDisplayText(Me.TreeListColumn1)
			tagList.Add(DispNamestr)
			CreateIndependentTag(e.Node.Checked, tagList, createElemNameList, Nothing)
		End If

	End Sub

	Private Sub NodeCheckState(ByVal Node As DevExpress.XtraTreeList.Nodes.TreeListNode)
	End Sub

	''' <summary>
	'''     刷新当前界面
	''' </summary>
	''' <remarks></remarks>
	Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad
	End Sub

	''' <summary>
	'''     重构选择构件
	''' </summary>
	''' <param name="pickPoint"></param>
	''' <remarks></remarks>
	Public Sub PickPointChange(ByVal pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange
	End Sub

	''' <summary>
	'''     重构范围选择
	''' </summary>
	''' <param name="pickBox"></param>
	''' <remarks></remarks>
	Public Sub PickBoxChange(ByVal pickBox As PickedBox) Implements BaseFormInterFace.PickBoxChange
	End Sub

	Private Sub IndependentTagCreateFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		' Icons are read from the Resources folder next to the executing assembly.
		Dim resPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location) + "\Resources\"
		Dim Pai As New ImageList
		For Each item In IconList
			Pai.Images.Add(ProjectXmlAndImge.DecryptClass.Decrypt_Img(resPath + item.ToString + ".png"))
		Next
		SetTreeListAttribute()
		TreeList1.SelectImageList = Pai
		Dim i As Integer = 0
		' Example: the first parent gets index 0, its children 1, 2 and so on, and the next parent
		' continues from there.
		For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes
			node.ExpandAll()
			node.ImageIndex = i
			node.SelectImageIndex = i
			i += 1

			For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
				n.ImageIndex = i
				n.SelectImageIndex = i
				i += 1
			Next
		Next
		' On the first open nothing has been saved yet, so the tree keeps its default checks.
		If isCheckStr Is Nothing Then Return
		For Each item As String In isCheckStr

			For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes
				' A matching parent ends the search for this name, but a matching child only
				' leaves its inner loop, so later parents are still scanned.
				If node.Checked = False AndAlso node.GetDisplayText(Me.TreeListColumn1) = item Then
					node.Checked = True
					Exit For
				End If
				For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
					Dim s As String = n.GetDisplayText(Me.TreeListColumn1)
					If s = item Then
						n.Checked = True
						Exit For
					End If
				Next
			Next
		Next
	End Sub

	Private Sub SetTreeListAttribute()
		TreeList1.OptionsView.ShowFocusedFrame = False
		TreeList1.OptionsSelection.EnableAppearanceFocusedCell = False
		TreeList1.OptionsSelection.EnableAppearanceFocusedRow = False
		TreeList1.OptionsView.ShowButtons = True
		TreeList1.LookAndFeel.UseDefaultLookAndFeel = False
		TreeList1.LookAndFeel.UseWindowsXPTheme = True
		TreeList1.TreeLineStyle = CType(12, DevExpress.XtraTreeList.LineStyle)
	End Sub

	Private Sub IndependentTagCreateFrm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		' Rebuilt on every close; parent names are de-duplicated, and checked child names are
		' added as they come.
		isCheckStr = New List(Of String)
		For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.Nodes
			If node.Checked AndAlso isCheckStr.Contains(node.GetDisplayText(TreeListColumn1)) = False Then
				isCheckStr.Add(node.GetDisplayText(TreeListColumn1))
			End If
			For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In node.Nodes
				If Not n.Checked Then Continue For
				isCheckStr.Add(n.GetDisplayText(TreeListColumn1))
			Next

		Next
		' Closing while the handler is busy would drop the pending event, so it is cancelled;
		' otherwise the handler is told that the form is being freed.
		If m_Handler.IsEventRun Then
			e.Cancel = True
		Else
			m_Handler.EventRaise(EnumButtonType.FreeForm)
		End If

	End Sub

	Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD
	End Function

	Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
		'这里的函数用于为子节点同步父节点的状态，参数为：父节点，父节点状态
		ControlHelper.TreeTool.SetCheckedChildNodes(e.Node, e.Node.CheckState)
		'下面这句话是用于当子节点全部选择了取消时，父节点也类似的取消选择，一般默认好象是只要有一个子节点被选父节点就被选中，但是不会自动取消选中
		SetCheckedParentNodes(e.Node)
		' Set before raising, so the handler knows which form to call back with these args.
		m_RevitHandler.mIObj = Me
		m_RevitHandler.EventRaise(e)
	End Sub
	''' <summary>
	''' An unchecked parent is checked once all its children are checked. For a checked parent,
	''' count starts at 9 and drops by one for each unchecked child, so any unchecked child uncheck
	''' the parent: three children with one unchecked gives 8.
	''' </summary>
	Private Sub SetCheckedParentNodes(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
		Dim count As Integer
		If node.ParentNode IsNot Nothing AndAlso node.ParentNode.Checked = False Then
			count = 0
			For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In node.ParentNode.Nodes
				If n.Checked Then count += 1
			Next
			If count = node.ParentNode.Nodes.Count Then
				node.ParentNode.Checked = True
			End If
			Return
		End If
		If node.ParentNode IsNot Nothing AndAlso node.ParentNode.Checked = True Then
			count = 9
			For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In node.ParentNode.Nodes
				If n.Checked = False Then count -= 1
			Next
			If count < 9 Then
				node.ParentNode.Checked = False
			End If
		End If

	End Sub
End Class
