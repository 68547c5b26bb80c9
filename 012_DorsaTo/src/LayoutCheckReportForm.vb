' Lists the cable trays, conduits and cable trenches in a Revit document in a tree, split by
' whether each element already has layout lines, and lets the user view and edit those lines in a
' grid. LoadTreeData builds the tree and highlights the elements without layout in red in the
' active view. Focusing an element node loads its ConduitLineItem rows through LayoutLinesBLL.
' Grid edits, multi-edit, row deletion and clearing write the rows back with SetLayoutList inside
' a Transaction queued by ExterEventHandler.Raise, and each of these first calls
' RevitData.SendEscToRevit. Closing the form undoes the view highlighting.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit.CommInit
Imports ComponentFunctionLib
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports RevitDevHelper
Imports RevitDevHelper.ExterEventHandler
Imports WelreMex

Public Class LayoutCheckReportForm
    Private _doc As Document
    Private _dsBll As DataStorageBLL

    ''' <summary>
    ''' This one list instance is bound as the grid's DataSource in gdcLayoutInfo_Load. Its contents
    ''' are cleared and refilled in place, so RefreshDataSource must be called after each change for
    ''' the grid to show it.
    ''' </summary>
    Private _listViewItems As New List(Of ConduitLineItem)
    ''' <summary>
    ''' Holds clones of the rows taken just before a queued write. The deferred handler then stores
    ''' the rows as they were at edit time, not the live list that the grid keeps changing.
    ''' </summary>
    Private _listViewItemsSnapShot As List(Of ConduitLineItem)

    Private _layoutBll As LayoutLinesBLL
    ''' <summary>
    ''' This stays Nothing until the first view-setting handler has run. It keeps the current
    ''' highlight so it can be reset before a new one or when the form closes.
    ''' </summary>
    Private _viewSettingBll As ElementViewSettingBLL

    Public Sub New(doc As Document)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._doc = doc
        Me._dsBll = New DataStorageBLL(doc)
        Me._layoutBll = New LayoutLinesBLL(doc)
    End Sub

    Private Sub gdcLayoutInfo_Load(sender As Object, e As EventArgs) Handles gdcLayoutInfo.Load
        Me.gdcLayoutInfo.DataSource = Me._listViewItems
    End Sub

    Private Sub gvLayoutInfo_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles gvLayoutInfo.CellValueChanged
        ' A change to LineCount makes the row recompute its line lengths before the write-back
        ' below. A change to any other column is written back without that step.
        If e.Column.FieldName.Equals("LineCount") Then
            Dim item As ConduitLineItem = Me.gvLayoutInfo.GetFocusedRow
            item.ResetLinesLength(False)
            Me.gdcLayoutInfo.RefreshDataSource()
        End If
        Me.UpdateLayoutInfoAfterLineItemChanged()
    End Sub

    Private Sub UpdateLayoutInfoAfterLineItemChanged()
        ' This relies on the focused tree node being an element node, whose ID is a Revit element
        ' id. Group nodes use negative ids, so GetElement finds nothing for them and no write is
        ' queued.
        Dim treeNodeItem As TreeNodeItem = Me.treeLayoutInfo.GetDataRecordByNode(Me.treeLayoutInfo.FocusedNode)
        Dim e As Element = Me._doc.GetElement(New ElementId(treeNodeItem.ID))
        If e IsNot Nothing AndAlso e.IsValidObject Then
            Me._listViewItemsSnapShot = Me._listViewItems.Select(Function(i) CType(i.Clone, ConduitLineItem)).ToList
            RevitData.SendEscToRevit()
            'Dim一个事务，设置新的布线
            ExterEventHandler.Raise(Sub(uiapp As UIApplication)
                                        Using t As New Transaction(Me._doc)
                                            t.Start("update layout")
                                            Me._layoutBll.SetLayoutList(e, Me._listViewItemsSnapShot, True)
                                            t.Commit()
                                        End Using
                                    End Sub)
        End If
    End Sub

    ''' <summary>
    ''' The list is cleared even when the new node is not an element. Focusing a group node or
    ''' nothing therefore leaves the grid empty.
    ''' </summary>
    Private Sub treeLayoutInfo_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles treeLayoutInfo.FocusedNodeChanged
        Me._listViewItems.Clear()
        ' Level 2 nodes are elements. Level 0 holds the two wired/unwired roots and level 1 holds
        ' the three component-type groups under each root.
        If e.Node IsNot Nothing AndAlso e.Node.Level = 2 Then
            Dim treeNodeItem As TreeNodeItem = Me.treeLayoutInfo.GetDataRecordByNode(e.Node)
            Dim element As Element = Me._doc.GetElement(New ElementId(treeNodeItem.ID))
            If element IsNot Nothing Then

                Dim listViewItems As List(Of ConduitLineItem) = Me._layoutBll.GetLayoutList(element)
                If listViewItems IsNot Nothing AndAlso listViewItems.Count > 0 Then
                    Me._listViewItems.AddRange(listViewItems)
                End If
            End If
        End If
        Me.gdcLayoutInfo.RefreshDataSource()
    End Sub

    Private Sub treeLayoutInfo_Load(sender As Object, e As EventArgs) Handles treeLayoutInfo.Load
        Me.LoadTreeData()
    End Sub

    Private Sub LoadTreeData()
        Dim listTreeNodeItems As New List(Of TreeNodeItem)
        ' Group nodes get negative ids, so they can never clash with element ids, which are
        ' positive. The two roots point at parent -10, which no node has, so they sit at the top.
        ' Each subgroup points at its root's id.
        Dim treeNodeItem = New TreeNodeItem(-1, -10, "已配线", 0)
        Dim treeNodeItem2 = New TreeNodeItem(-2, -10, "未配线", 0)
        Dim treeNodeItem3 = New TreeNodeItem(-3, -1, "已配线桥架", 0)
        Dim treeNodeItem4 = New TreeNodeItem(-4, -1, "已配线配管", 0)
        Dim treeNodeItem5 = New TreeNodeItem(-7, -1, "已配线电缆沟", 0)
        Dim treeNodeItem6 = New TreeNodeItem(-5, -2, "未配线桥架", 0)
        Dim treeNodeItem7 = New TreeNodeItem(-6, -2, "未配线配管", 0)
        Dim treeNodeItem8 = New TreeNodeItem(-8, -2, "未配线电缆沟", 0)
        listTreeNodeItems.Add(treeNodeItem)
        listTreeNodeItems.Add(treeNodeItem3)
        listTreeNodeItems.Add(treeNodeItem4)
        listTreeNodeItems.Add(treeNodeItem5)
        listTreeNodeItems.Add(treeNodeItem2)
        listTreeNodeItems.Add(treeNodeItem6)
        listTreeNodeItems.Add(treeNodeItem7)
        listTreeNodeItems.Add(treeNodeItem8)
        Dim noneLayoutElements As New List(Of ElementId)
        ' Elements are kept only when their component-type property equals one of the three labels
        ' used for the groups below. Elements with any other value never appear in the tree.
        Dim fitleredElements As IEnumerable(Of Element) = New FilteredElementCollector(Me._doc).WhereElementIsNotElementType.Where(Function(e) (PropertyOperate.GetPropertyValue(e, "构件类型").Equals("桥架") OrElse PropertyOperate.GetPropertyValue(e, "构件类型").Equals("配管")) OrElse PropertyOperate.GetPropertyValue(e, "构件类型").Equals("电缆沟"))
        If fitleredElements IsNot Nothing AndAlso fitleredElements.Count > 0 Then
            For Each e As Element In fitleredElements
                If e.IsValidObject Then
                    Dim listViewItems As List(Of ConduitLineItem) = Me._layoutBll.GetLayoutList(e)
                    Dim parameter As Parameter = e.LookupParameter("尺寸")
                    Dim displayName As String = e.Name

                    ' The node text is the element name plus the size parameter when it exists,
                    ' then the id. For example, name "Tray", size "200x100" and id 12345 give
                    ' "Tray_200x100(12345)". Without the size parameter the text is "Tray(12345)".
                    If parameter Is Nothing = False Then
                        displayName &= "_" & parameter.AsString & "(" & e.Id.IntegerValue.ToString & ")"
                    Else
                        displayName &= "(" & e.Id.IntegerValue.ToString & ")"
                    End If
                    Dim componentType As String = PropertyOperate.GetPropertyValue(e, "构件类型")
                    ' An element goes under the wired root when GetLayoutList returns at least one
                    ' row. Otherwise it goes under the unwired root and is also recorded for red
                    ' highlighting.
                    If listViewItems IsNot Nothing AndAlso listViewItems.Count > 0 Then

                        If componentType.Equals("桥架") Then
                            listTreeNodeItems.Add(New TreeNodeItem(e.Id.IntegerValue, treeNodeItem3.ID, displayName, 0))
                        ElseIf componentType.Equals("配管") Then
                            listTreeNodeItems.Add(New TreeNodeItem(e.Id.IntegerValue, treeNodeItem4.ID, displayName, 0))
                        ElseIf componentType.Equals("电缆沟") Then
                            listTreeNodeItems.Add(New TreeNodeItem(e.Id.IntegerValue, treeNodeItem5.ID, displayName, 0))
                        End If

                    Else
                        If componentType.Equals("桥架") Then
                            listTreeNodeItems.Add(New TreeNodeItem(e.Id.IntegerValue, treeNodeItem6.ID, displayName, 0))
                        ElseIf componentType.Equals("配管") Then
                            listTreeNodeItems.Add(New TreeNodeItem(e.Id.IntegerValue, treeNodeItem7.ID, displayName, 0))
                        ElseIf componentType.Equals("电缆沟") Then
                            listTreeNodeItems.Add(New TreeNodeItem(e.Id.IntegerValue, treeNodeItem8.ID, displayName, 0))
                        End If

                        noneLayoutElements.Add(e.Id)
                    End If
                End If

            Next

        End If
        Me.treeLayoutInfo.DataSource = listTreeNodeItems
        Me.treeLayoutInfo.ExpandAll()
        ' The view change is queued rather than applied directly. Any earlier highlight is reset
        ' before a new ElementViewSettingBLL replaces it, so repeated reloads do not pile up
        ' overrides. Both steps happen in one transaction.
        ExterEventHandler.Raise(Sub(uiapp As UIApplication)
                                    Using t As New Transaction(Me._doc)
                                        t.Start("view setting")
                                        If Me._viewSettingBll IsNot Nothing Then
                                            Me._viewSettingBll.Reset()
                                        End If
                                        Me._viewSettingBll = New ElementViewSettingBLL(Me._doc, noneLayoutElements, Me._doc.ActiveView)
                                        Me._viewSettingBll.ApplyNewSetting(New Color(255, 0, 0), True)
                                        t.Commit()
                                    End Using

                                End Sub)


    End Sub

    Private Sub treeLayoutInfo_DoubleClick(sender As Object, e As EventArgs) Handles treeLayoutInfo.DoubleClick
        ' Only element nodes react, so double-clicking a group header does nothing. The element is
        ' then selected in the active UI document and brought into view.
        If Me.treeLayoutInfo.FocusedNode.Level = 2 Then
            Dim treeNodeItem As TreeNodeItem = Me.treeLayoutInfo.GetDataRecordByNode(Me.treeLayoutInfo.FocusedNode)
            If treeNodeItem IsNot Nothing Then
                Dim element As Element = Me._doc.GetElement(New ElementId(treeNodeItem.ID))
                If element IsNot Nothing AndAlso element.IsValidObject Then
                    RevitData.Revit.UIApp.ActiveUIDocument.Selection.SetElementIds({element.Id})
                    RevitData.Revit.UIApp.ActiveUIDocument.ShowElements(element.Id)
                End If
            End If
        End If
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' An empty key leaves any current filter in place. Single quotes are doubled so the key
        ' stays inside the Like literal. For example, the key O'Neil becomes (Text) Like
        ' '%O''Neil%'.
        If Not String.IsNullOrEmpty(Me.txtSearchKey.Text) Then
            Me.treeLayoutInfo.Columns("Text").FilterInfo = New TreeListColumnFilterInfo("(Text) Like '%" & Me.txtSearchKey.Text.Replace("'", "''") & "%'")
        End If
    End Sub

    Private Sub btnResetSearch_Click(sender As Object, e As EventArgs) Handles btnResetSearch.Click
        Me.treeLayoutInfo.Columns("Text").FilterInfo = Nothing
    End Sub

    Private Sub btnMultiEdit_Click(sender As Object, e As EventArgs) Handles btnMultiEdit.Click
        Dim selectedRows() = Me.gvLayoutInfo.GetSelectedRows
        If selectedRows.Count = 0 Then
            MessageBox.Show("未选择需要批量修改的行")
            Return
        End If
        ' MultiEdit is passed to the dialog as a callback and is also called here with the
        ' dialog's ConduitItem once the user confirms with OK.
        Dim multiEditForm As New LayoutMultiEditForm(AddressOf MultiEdit)
        If multiEditForm.ShowDialog(Me) = DialogResult.OK Then
            MultiEdit(multiEditForm.ConduitItem)
        End If


    End Sub

    ''' <summary>
    ''' Applies tempItem to every selected grid row and then stores all rows of the focused element.
    ''' In tempItem a zero number or an empty string means "leave unchanged". For example, LineCount
    ''' 0 with Scale 1.5 changes only Scale on each selected row.
    ''' </summary>
    Public Sub MultiEdit(tempItem As ConduitLineItem)
        Dim workingNode As TreeListNode = Me.treeLayoutInfo.FocusedNode
        Dim treeNodeItem As TreeNodeItem = Me.treeLayoutInfo.GetDataRecordByNode(workingNode)
        Dim currentSelectedElement As Element = Me._doc.GetElement(New ElementId(treeNodeItem.ID))
        If currentSelectedElement IsNot Nothing AndAlso currentSelectedElement.IsValidObject Then
            Dim selectedRows() = Me.gvLayoutInfo.GetSelectedRows
            For Each rowIndex As Integer In selectedRows
                Dim cItem As ConduitLineItem = Me.gvLayoutInfo.GetRow(rowIndex)
                If tempItem.LineCount > 0 Then
                    cItem.LineCount = tempItem.LineCount
                End If

                If tempItem.Scale > 0.0 Then
                    cItem.Scale = tempItem.Scale
                End If

                If String.IsNullOrEmpty(tempItem.WeakStrongElec) = False Then
                    cItem.WeakStrongElec = tempItem.WeakStrongElec
                End If

                If String.IsNullOrEmpty(tempItem.Specification) = False Then
                    cItem.Specification = tempItem.Specification
                End If

                If String.IsNullOrEmpty(tempItem.ClassType) = False Then
                    cItem.ClassType = tempItem.ClassType
                End If

                If tempItem.SectionArea > 0.0 Then
                    cItem.SectionArea = tempItem.SectionArea
                End If

                ' Line lengths are recomputed for every selected row, even when only a text field
                ' changed.
                cItem.ResetLinesLength(False)
            Next

            ' The whole list is cloned, not just the edited rows, because SetLayoutList is given
            ' the element's complete row set.
            Dim listSnapShot As List(Of ConduitLineItem) = Me._listViewItems.Select(Function(i) CType(i.Clone, ConduitLineItem)).ToList
            RevitData.SendEscToRevit()
            ExterEventHandler.Raise(Sub(uiapp As UIApplication)
                                        Using t As New Transaction(Me._doc)
                                            t.Start("update layout")
                                            Me._layoutBll.SetLayoutList(currentSelectedElement, listSnapShot, True)
                                            t.Commit()
                                        End Using

                                    End Sub)

            Me.gdcLayoutInfo.RefreshDataSource()
        End If


    End Sub

    Private Sub btnDeleteLayout_Click(sender As Object, e As EventArgs) Handles btnDeleteLayout.Click
        Dim selectedRows() = Me.gvLayoutInfo.GetSelectedRows
        If selectedRows Is Nothing OrElse selectedRows.Count <= 0 Then
            Return
        End If
        RevitData.SendEscToRevit()

        ' Row deletion and the write-back both run inside the queued handler. What is stored is
        ' the list that remains after the selected rows are removed, and it is written to the
        ' element focused when the handler runs.
        ExterEventHandler.Raise(Function(uiapp As UIApplication)
                                    Dim workingNode As TreeListNode = Me.treeLayoutInfo.FocusedNode
                                    Dim treeNodeItem As TreeNodeItem = Me.treeLayoutInfo.GetDataRecordByNode(workingNode)
                                    Dim currentSelectedElement As Element = Me._doc.GetElement(New ElementId(treeNodeItem.ID))
                                    If currentSelectedElement IsNot Nothing Then
                                        Using t As New Transaction(Me._doc)
                                            t.Start("delete layout info")
                                            Me.gvLayoutInfo.DeleteSelectedRows()
                                            Me._layoutBll.SetLayoutList(currentSelectedElement, Me._listViewItems, True)
                                            t.Commit()
                                        End Using
                                    End If


                                End Function)
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        RevitData.SendEscToRevit()
        ' The tree is rebuilt from the document. The highlight is also redone, so elements that
        ' gained or lost layout lines move between the two roots.
        Me.LoadTreeData()
    End Sub

    Private Sub LayoutCheckReportForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.ResetView()
    End Sub

    Private Sub ResetView()
        ' Nothing was highlighted if no view setting exists yet, so there is nothing to undo.
        If Me._viewSettingBll IsNot Nothing Then
            RevitData.SendEscToRevit()

            ExterEventHandler.Raise(Sub(uiapp As UIApplication)
                                        Using t As New Transaction(Me._doc)
                                            t.Start("view resetting")
                                            Me._viewSettingBll.Reset()
                                            t.Commit()
                                        End Using
                                    End Sub)

        End If
    End Sub

    Private Sub btnLinesLength_Click(sender As Object, e As EventArgs) Handles btnLinesLength.Click
        ' The dialog edits the focused row directly. Only on OK is the grid refreshed and the
        ' element's rows written back.
        Dim item As ConduitLineItem = Me.gvLayoutInfo.GetFocusedRow
        Dim setLinesLengthForm As New LinesLengthSettingForm(item)
        If setLinesLengthForm.ShowDialog(Me) = DialogResult.OK Then
            Me.gdcLayoutInfo.RefreshDataSource()
            Me.UpdateLayoutInfoAfterLineItemChanged()
        End If
    End Sub

    Private Sub 清空配线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空配线ToolStripMenuItem.Click
        Dim multiSelects As TreeListMultiSelection = Me.treeLayoutInfo.Selection
        If multiSelects IsNot Nothing AndAlso multiSelects.Count > 0 Then
            RevitData.SendEscToRevit()
            ExterEventHandler.Raise(Sub(uiapp As UIApplication)
                                        Using t As New Transaction(Me._doc)
                                            t.Start("delete all layout info")
                                            For Each multSelect In multiSelects
                                                Dim treeItem As TreeNodeItem = Me.treeLayoutInfo.GetDataRecordByNode(multSelect)
                                                ' Selected group nodes are skipped because their ids
                                                ' are negative. Each selected element gets Nothing
                                                ' as its layout list.
                                                If treeItem.ID > 0 Then
                                                    Dim element As Element = Me._doc.GetElement(New ElementId(treeItem.ID))
                                                    If element IsNot Nothing Then
                                                        Me._layoutBll.SetLayoutList(element, Nothing, True)
                                                    End If

                                                End If
                                            Next

                                            t.Commit()
                                        End Using

                                        ' The tree is reloaded inside the same handler after the
                                        ' transaction has committed. The cleared elements then
                                        ' show up under the unwired root and are highlighted red.
                                        Me.LoadTreeData()
                                    End Sub)
        End If

    End Sub


End Class
