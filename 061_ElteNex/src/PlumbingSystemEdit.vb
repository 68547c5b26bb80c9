' Edits the plumbing circuits (PlumbingProjectSystem objects) that sit under the node chosen in a
' system tree, showing them in a grid bound to an ArrayList. When the tree node changes, that
' ArrayList is rebuilt from the node's non-deleted circuit children. Add, delete, copy and reorder
' each change the model first and then the bound list, so the grid order matches the model's child
' order, and then call RefreshData. SystemManager must be set before adding or copying, because
' new circuits are built with it. Bulk-attribute dialogs write their chosen values onto every
' selected row.
Imports PeltaTia
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.NetExtension.ConvertEx
Imports RaldaZa.NetExtension.DataEx

Public Class PlumbingSystemEdit
  Private mDeleteList As New List(Of Integer)
  Dim mSystemManager As AzSystemManager

  ''' <summary>
  ''' Setting the manager also passes it to the tree, so the tree and the circuits created here
  ''' share one manager.
  ''' </summary>
  Public Property SystemManager() As AzSystemManager
    Get
      Return mSystemManager
    End Get
    Set(ByVal value As AzSystemManager)
      mSystemManager = value

      Me.treeSystem.SystemManager = value
    End Set
  End Property

  ''' <summary>
  ''' Returns the tree's active node, not the focused grid row.
  ''' </summary>
  Public ReadOnly Property CurrentTreeNode() As AzSystemBase
    Get
      Return Me.treeSystem.ActiveSystem
    End Get
  End Property

  Public Sub RefreshTreeSystem()
    Me.treeSystem.RefreshSystemView()
  End Sub

  ''' <summary>
  ''' Lists only specialities of the 水暖工程 category; parsing each value's name back gives a boxed
  ''' enum item for the combo.
  ''' </summary>
  Private Sub PlumbingSystemEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    For Each mySpeciality As AzSpecialityType In ComponentMethod.GetSpecialitiesByCategory(AzSpecialityCategory.水暖工程)
      Me.riCmbSpecialityType.Items.Add([Enum].Parse(GetType(AzSpecialityType), mySpeciality.ToString))
    Next

    GvSystemRowHeadShow()
  End Sub

  ''' <summary>
  ''' Hides the bookkeeping fields so they are not shown or edited in the grid.
  ''' </summary>
  Private Sub GvSystemRowHeadShow()
    Me.gvSystem.Columns("ID").Visible = False
    Me.gvSystem.Columns("IsDelete").Visible = False
    Me.gvSystem.Columns("ParentID").Visible = False
  End Sub

  ''' <summary>
  ''' The new circuit goes under the active tree node. It is named "未命名" unless a row is focused, in
  ''' which case that row supplies the next name.
  ''' </summary>
  Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click, 新建回路ToolStripMenuItem.Click
    Dim mySelectSystem As AzSystemBase = Me.treeSystem.ActiveSystem
    If mySelectSystem Is Nothing OrElse mySelectSystem.SystemManager Is Nothing Then
      Exit Sub
    End If

    Dim mySystemBase As PlumbingProjectSystem = New PlumbingProjectSystem(Me.SystemManager, "未命名", 0)
    mySystemBase.JunctionType = "焊接"
    If Me.gvSystem.FocusedRowHandle >= 0 Then
      Dim myData As PlumbingProjectSystem = Me.gvSystem.GetRow(Me.gvSystem.FocusedRowHandle)
      mySystemBase.Name = myData.GetNextSystemName(False)
    End If
    mySystemBase.IsInsulate = False
    mySystemBase.IsPaint = False
    mySelectSystem.AddChildData(mySystemBase, True)

    ' A Nothing source means the node had no visible circuits, so a new list is created and bound;
    ' otherwise the new circuit is appended to the end of the bound list.
    Dim myDataSource As ArrayList = Nothing
    If Me.gcSystem.DataSource Is Nothing Then
      myDataSource = New ArrayList
      myDataSource.Add(mySystemBase)
      Me.gcSystem.DataSource = myDataSource
    Else
      myDataSource = Me.gcSystem.DataSource
      myDataSource.Add(mySystemBase)
    End If
    Me.gvSystem.RefreshData()
  End Sub

  ''' <summary>
  ''' Deletes every selected row, not just the focused one.
  ''' </summary>
  Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click, 删除回路ToolStripMenuItem.Click
    If Me.gvSystem.FocusedRowHandle < 0 Then
      MessageBox.Show(Me, "请先选择需要删除项!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Exit Sub
    End If

    Dim mySystemList As New List(Of Object)

    '得到所有选中行
    Dim myRowHandeles As Integer() = Me.gvSystem.GetSelectedRows
    ' Row objects are collected before any removal, because removing items from the source shifts
    ' row handles and later GetRow calls would return the wrong objects.
    For Each myHandle As Integer In myRowHandeles
      mySystemList.Add(Me.gvSystem.GetRow(myHandle))
    Next

    For Each myData As PlumbingProjectSystem In mySystemList
      myData.Delete()
      CType(Me.gvSystem.DataSource, ArrayList).Remove(myData)
    Next

    Me.gvSystem.RefreshData()
  End Sub

  ''' <summary>
  ''' Circuits are listed only when the node's first child is a circuit. Children with IsDelete set
  ''' stay in the tree but are left out of the grid.
  ''' </summary>
  Private Sub treeSystem_ActiveSystemChanged(sender As Object, e As EventArgs) Handles treeSystem.ActiveSystemChanged
    If Me.treeSystem.ActiveSystem Is Nothing Then
      Me.gcSystem.DataSource = Nothing
    Else
      If Me.treeSystem.ActiveSystem.ChildDatas.Count > 0 AndAlso TypeOf Me.treeSystem.ActiveSystem.ChildDatas(0) Is PlumbingProjectSystem Then
        Dim systemList As New ArrayList
        Dim myChildDatas() As TreeData = Me.treeSystem.ActiveSystem.GetChildDatas(GetType(PlumbingProjectSystem))
        For Each mysystem As PlumbingProjectSystem In myChildDatas
          If mysystem.IsDelete = False Then
            systemList.Add(mysystem)
          End If
        Next
        ' An empty list is replaced by Nothing, which btnAdd relies on when it builds a fresh
        ' list.
        If systemList.Count > 0 Then
          Me.gcSystem.DataSource = systemList
        Else
          Me.gcSystem.DataSource = Nothing
        End If
      Else
        Me.gcSystem.DataSource = Nothing
      End If
    End If

    ' Adding is allowed only on a node with no children or with circuit children, so circuits are
    ' not mixed with other child kinds.
    If (Not Me.treeSystem.ActiveSystem Is Nothing) AndAlso (Me.treeSystem.ActiveSystem.ChildDatas.Count = 0 OrElse TypeOf Me.treeSystem.ActiveSystem.ChildDatas(0) Is PlumbingProjectSystem) Then
      Me.btnAdd.Enabled = True
      Me.新建回路ToolStripMenuItem.Enabled = True
    Else
      Me.btnAdd.Enabled = False
      Me.新建回路ToolStripMenuItem.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Each selected row is copied under the same parent as its source and appended to the end of the
  ''' grid list.
  ''' </summary>
  Private Sub btnCopyCircuit_Click(sender As Object, e As EventArgs) Handles btnCopyCircuit.Click, 复制回路ToolStripMenuItem.Click
    Dim rows() As Integer = Me.gvSystem.GetSelectedRows()
    If rows.Length = 0 Then
      MessageBox.Show(Me, "请选择需要复制的项!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Exit Sub
    End If

    Dim mySystemList As ArrayList = Me.gcSystem.DataSource

    For Each row As Integer In rows
      Dim myOrignSystem As AzSystemBase = Me.gvSystem.GetRow(row)

      Dim oneSystem As PlumbingProjectSystem = New PlumbingProjectSystem(Me.SystemManager, "复制的回路", 0)
      oneSystem.CopyFrom(myOrignSystem)
      ' The name and JunctionType are set from the source after CopyFrom, so the copy gets its own
      ' next name.
      oneSystem.Name = myOrignSystem.GetNextSystemName(False)
      oneSystem.JunctionType = CType(myOrignSystem, PlumbingProjectSystem).JunctionType
      myOrignSystem.Parent.AddChildData(oneSystem, True)

      mySystemList.Add(oneSystem)
    Next

    Me.gvSystem.RefreshData()
  End Sub

  ''' <summary>
  ''' The list is reordered only if the model swap succeeds. For [A,B,C] with C focused, removing C
  ''' gives [A,B], IndexOf(B)=1, and inserting gives [A,C,B]. MovePrev then keeps focus on C.
  ''' </summary>
  Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click, 上移ToolStripMenuItem.Click
    If Me.gvSystem.IsFirstRow Then
      MessageBox.Show(Me, "已经是第一行, 不能上移!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Exit Sub
    End If
    Dim myData As PlumbingProjectSystem = Me.gvSystem.GetFocusedRow
    Dim myPrevData As PlumbingProjectSystem = Me.gvSystem.GetRow(Me.gvSystem.GetPrevVisibleRow(Me.gvSystem.FocusedRowHandle))
    Dim result As Boolean = myData.Parent.SwopData(myData, myPrevData)
    If result Then
      Dim myList As ArrayList = Me.gvSystem.DataSource
      myList.Remove(myData)
      myList.Insert(myList.IndexOf(myPrevData), myData)
      Me.gvSystem.RefreshData()
      Me.gvSystem.MovePrev()
    End If
  End Sub

  ''' <summary>
  ''' The next item is removed and reinserted in front of the focused one. For [A,B,C] with A
  ''' focused, removing B gives [A,C], IndexOf(A)=0, and inserting gives [B,A,C]. MoveNext keeps
  ''' focus on A.
  ''' </summary>
  Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click, 下移ToolStripMenuItem.Click
    If Me.gvSystem.IsLastRow Then
      MessageBox.Show(Me, "已经是最后一行, 不能下移!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Exit Sub
    End If
    Dim myData As PlumbingProjectSystem = Me.gvSystem.GetFocusedRow
    Dim myNextData As PlumbingProjectSystem = Me.gvSystem.GetRow(Me.gvSystem.GetNextVisibleRow(Me.gvSystem.FocusedRowHandle))
    Dim result As Boolean = myData.Parent.SwopData(myData, myNextData)
    If result Then
      Dim mylist As ArrayList = Me.gcSystem.DataSource
      mylist.Remove(myNextData)
      mylist.Insert(mylist.IndexOf(myData), myNextData)
      Me.gvSystem.RefreshData()
      Me.gvSystem.MoveNext()
    End If
  End Sub

  ''' <summary>
  ''' Refills the system-type choices from the focused row's speciality, so the dropdown matches
  ''' that row.
  ''' </summary>
  Private Sub gvSystem_CustomRowCellEdit(sender As Object, e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvSystem.CustomRowCellEdit
    Dim systemBase As AzSystemBase = Me.gvSystem.GetFocusedRow
    If systemBase Is Nothing Then
      Exit Sub
    End If
    Me.riCboxSystemType.Items.Clear()
    Me.riCboxSystemType.Items.AddRange(ComponentMethod.GetSystemTypes(systemBase.SpecialityType))
  End Sub

  Private Sub gvSystem_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles gvSystem.SelectionChanged
    Dim selectCount = Me.gvSystem.GetSelectedRows().Length
    ' With several rows selected, add, copy and move are disabled and delete keeps its state. A
    ' single selection or none re-enables all five buttons.
    If selectCount > 1 Then
      Me.btnAdd.Enabled = False
      Me.btnCopyCircuit.Enabled = False
      Me.btnMoveDown.Enabled = False
      Me.btnMoveUp.Enabled = False
    Else
      Me.btnAdd.Enabled = True
      Me.btnCopyCircuit.Enabled = True
      Me.btnDelete.Enabled = True
      Me.btnMoveDown.Enabled = True
      Me.btnMoveUp.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' The dialog reports which attribute was picked (SelectText) and its value. Only "管道材质" and
  ''' "连接方式" change rows; any other text just refreshes the grid.
  ''' </summary>
  Private Sub sbtnUpdateAttribute_Click(sender As Object, e As EventArgs) Handles sbtnUpdateAttribute.Click
    Dim updateSystemAttrFrm As UpdateSystemAttrFrm = New UpdateSystemAttrFrm(AzSpecialityCategory.水暖工程)
    Dim dr As DialogResult = updateSystemAttrFrm.ShowDialog(New WindowsHandler)
    If (dr = DialogResult.OK) Then
      Select Case updateSystemAttrFrm.SelectText
        Case "管道材质"

          For Each myHandle As Integer In Me.gvSystem.GetSelectedRows
            Dim myPlumbing As PlumbingProjectSystem = Me.gvSystem.GetRow(myHandle)
            myPlumbing.Material = updateSystemAttrFrm.SelectValue
          Next

        Case "连接方式"

          For Each myHandle As Integer In Me.gvSystem.GetSelectedRows
            Dim myPlumbing As PlumbingProjectSystem = Me.gvSystem.GetRow(myHandle)
            myPlumbing.JunctionType = updateSystemAttrFrm.SelectValue
          Next
      End Select

      Me.gvSystem.RefreshData()
    End If
    ' The dialog is disposed whether or not it was confirmed.
    updateSystemAttrFrm.Dispose()

  End Sub

  ''' <summary>
  ''' The dialog raises ConfirmEvent to apply its values, and the handler is attached to this
  ''' instance only.
  ''' </summary>
  Private Sub sbtnBulkEditing_Click(sender As Object, e As EventArgs) Handles sbtnBulkEditing.Click
    Dim f = New BulkEditingPlumbingFrm
    AddHandler f.ConfirmEvent, AddressOf ConfirmEvent
    f.ShowDialog(New WindowsHandler)
    f.Dispose()
  End Sub
  ''' <summary>
  ''' 编辑管道模型的属性
  ''' </summary>
  ''' <param name="m"></param>
  ''' <remarks></remarks>
  Private Sub ConfirmEvent(ByVal m As PlumbingModel)
    ' Nothing means no values were confirmed. Otherwise all four properties are overwritten on
    ' every selected row.
    If m Is Nothing Then Exit Sub

    For Each myHandle As Integer In Me.gvSystem.GetSelectedRows
      Dim myPlumbing As PlumbingProjectSystem = Me.gvSystem.GetRow(myHandle)
      myPlumbing.SpecialityType = m.SpecialityType
      myPlumbing.SystemType = m.SystemType
      myPlumbing.Material = m.Material
      myPlumbing.JunctionType = m.JunctionType
    Next
    Me.gvSystem.RefreshData()
  End Sub

  ''' <summary>
  ''' Unbinds the grid before a tree node is deleted, so it no longer lists that node's circuits.
  ''' </summary>
  Private Sub treeSystem_NodeDeleting(sender As Object, e As EventArgs) Handles treeSystem.NodeDeleting
    Me.gcSystem.DataSource = Nothing
  End Sub

End Class
