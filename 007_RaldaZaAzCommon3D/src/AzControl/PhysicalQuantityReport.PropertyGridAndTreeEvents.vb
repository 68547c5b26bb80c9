' Handles the events of the physical-quantity report control, which links a tree list of quantity
' rows, a property grid for the component behind a row, a popup menu, formula editors and a
' check-list tree. Focusing a tree node clears the grid and refills the check-list tree. Editing
' the name, wiring or unit cell loads the row's component into the grid. Editing a grid cell
' writes the change back to the selected component rows and redraws them. Expand and collapse
' state is copied into the records unless isOnRecoverExpandState is set, and the key handlers
' insert bracket pairs into the formula editors.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.Component
Imports RaldaZa.AzCommon3D.AzData
Imports RaldaZa.NetExtension
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes

Namespace AzControl
Partial Public Class PhysicalQuantityReport
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the given nodes minus any node that is a direct child of another node in the same
    ''' list, so [A, A1, B] with A1 in A.Nodes gives [A, B]; a grandchild is kept because only
    ''' Nodes.Contains is checked.
    ''' </summary>
    Public Function GetfocusedItem(ByVal lisFocusedNode As List(Of TreeListNode)) As List(Of TreeListNode)
        Dim lisNode As New List(Of TreeListNode)
        lisNode.AddRange(lisFocusedNode)
        For Each nodeRoot In lisFocusedNode
            For Each nodeChildren In lisFocusedNode
                If nodeRoot.Nodes.Contains(nodeChildren) Then
                    lisNode.Remove(nodeChildren)
                End If
            Next
        Next

        Return lisNode
    End Function


    Private Sub physicalQuantityReport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The edit buttons are shown or hidden from AllowEdit once, when the control loads.
        SetEditButtonVisible(AllowEdit)
    End Sub

    Private Sub physicalQuantityItem_PhysicalQuantityPropertyChanged(ByVal sender As Object, ByVal e As PhysicalQuantityPropertyChangedEventArgs)
        Dim physicalItem = DirectCast(sender, PhysicalQuantityItem)
    End Sub

    Private Sub pmPhysical_BeforePopup(sender As Object, e As CancelEventArgs) Handles pmPhysical.BeforePopup
        ' With no item loaded, the menu can neither paste nor clear.
        If _physicalQuantityItem Is Nothing Then
            barBtnPasteTo.Enabled = False
            barBtnPasteOtherProjectDataTo.Enabled = False
            barBtnClearSelected.Enabled = False
        Else
            ' Clearing is offered only when more than one tree node is selected.
            If tlPhysicalQuantity.Selection.Count > 1 Then
                barBtnClearSelected.Enabled = True
            Else
                barBtnClearSelected.Enabled = False
            End If

            barBtnPasteTo.Enabled = _physicalQuantityItem.CanPaste()
            ' Pasting from another project depends only on the clipboard holding data in this
            ' named custom format.
            barBtnPasteOtherProjectDataTo.Enabled = (Clipboard.ContainsData("RaldaZa.Azsl.PhysicalData"))
        End If
    End Sub

    ''' <summary>
    ''' Writes a property-grid edit back into the selected report rows; with more than one top-level
    ''' selected row it first asks for confirmation, because same-system rows may be merged.
    ''' </summary>
    Private Sub prgComponent_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles prgComponent.CellValueChanged
        Dim lisSelectedNode As New List(Of TreeListNode)
        lisSelectedNode.AddRange(tlPhysicalQuantity.Selection)
        Dim lisFocusedNode As List(Of TreeListNode) = GetfocusedItem(lisSelectedNode)
        If lisFocusedNode.Count > 1 Then
            ' The default button is Button2 (No), so pressing Enter cancels the whole edit before
            ' any row is touched.
            If MessageBox.Show(Me, "      是否将报表多选项属性修改且同系统下属性相同的数据行合并到同名称的另一数据行？" & vbCrLf & _
                               "       单击【是】按钮，选中项数据全部修改，同系统合并项将导致当前数据行中的手工计算式、套数、预留、系数、备注信息丢失，只保留图形计算式；" & vbCrLf & _
                               "       单击【否】按钮，将会取消属性修改。",
                               "警告", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Return
            End If
        End If

        ' In multi-row mode, count indexes SelectedObjects and advances once per updated row, so
        ' the order of the selected rows must match the order of the grid's objects.
        Dim count As Integer = 0

        Dim lisComponent As New List(Of AzComponent)
        ' DirectCast on the array succeeds only if SelectedObjects really has the runtime type
        ' AzComponent(); otherwise it throws InvalidCastException.
        lisComponent.AddRange(DirectCast(prgComponent.SelectedObjects, AzComponent()))

        ' Loops over the full selection, not the reduced list; children are filtered out below
        ' instead.
        For Each nodeFocused In lisSelectedNode
            Dim physicalQuantityFocused = DirectCast(tlPhysicalQuantity.GetDataRecordByNode(nodeFocused), PhysicalQuantity)
            If physicalQuantityFocused Is Nothing Then
                Continue For
            End If

            ' System and group rows carry no component and are skipped.
            If physicalQuantityFocused.IsComponentData = False Then
                Continue For
            End If

            Dim parentQuantity As PhysicalQuantity = Nothing
            If physicalQuantityFocused.Parent IsNot Nothing Then
                parentQuantity = DirectCast(physicalQuantityFocused.Parent, PhysicalQuantity)
            End If

            ' A component child whose component parent is also selected is skipped, because the
            ' parent's update already covers it.
            If parentQuantity IsNot Nothing AndAlso parentQuantity.IsComponentData = True AndAlso lisSelectedNode.Contains(nodeFocused.ParentNode) Then
                Continue For
            End If

            Dim updatedNode As TreeListNode = nodeFocused
            ' If the parent is not selected, the update is redirected to the parent record and
            ' node, so changes always apply at the top component level.
            If parentQuantity IsNot Nothing AndAlso parentQuantity.IsComponentData = True Then
                physicalQuantityFocused = DirectCast(tlPhysicalQuantity.GetDataRecordByNode(nodeFocused.ParentNode), PhysicalQuantity)
                updatedNode = nodeFocused.ParentNode
            End If

            Dim isUpdater As Boolean = False
            ' Multi mode passes the next grid object with True, and single mode passes the grid's
            ' only object with False; the Boolean result decides between redrawing and resetting.
            If lisFocusedNode.Count > 1 Then
                isUpdater = physicalQuantityFocused.UpdataComponentProperty(lisComponent(count), True)
                count += 1
            Else
                isUpdater = physicalQuantityFocused.UpdataComponentProperty(DirectCast(prgComponent.SelectedObject, AzComponent), False)
            End If

            If isUpdater Then
                ' Only the updated node and its direct children are redrawn after an update.
                tlPhysicalQuantity.RefreshNode(updatedNode)
                For Each node As TreeListNode In updatedNode.Nodes
                    tlPhysicalQuantity.RefreshNode(node)
                Next

            Else
                ' A rejected update resets the grid to the project's component for the row's
                ' PropertyId, so the grid no longer shows the refused value.
                prgComponent.SelectedObject = physicalQuantityFocused.QuantityItem.KindProject.GetComponent(physicalQuantityFocused.PropertyId)
            End If

        Next


    End Sub

    ''' <summary>
    ''' Validates two GeneralWiring rows, found by caption. The second specification must not be
    ''' blank. The second count must parse as a Byte other than 0, so only 1–255 passes; "0", "256",
    ''' "-1" and "abc" all fail.
    ''' </summary>
    Private Sub prgComponent_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles prgComponent.ValidatingEditor
        If TypeOf prgComponent.SelectedObject Is GeneralWiring Then

            If prgComponent.FocusedRow.Properties.Caption = "配线规格2" AndAlso (e.Value Is Nothing OrElse String.IsNullOrWhiteSpace(e.Value.ToString)) Then
                e.Valid = False
                e.ErrorText = "配线规格2不能为空！"
                Return
            End If

            If prgComponent.FocusedRow.Properties.Caption = "配线根数2" Then
                Dim i As Byte = 0
                If e.Value Is Nothing OrElse Not Byte.TryParse(e.Value.ToString, i) OrElse i = 0 Then
                    e.Valid = False
                    e.ErrorText = "配线根数2不能为空且必须为大于0的整数值！"
                    Return
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' On every new object the position row is hidden. For wiring, the second wiring row is hidden
    ''' when Wiring2 is Nothing, and for a distribution box the height row is made read-only.
    ''' </summary>
    Private Sub prgComponent_DataSourceChanged(ByVal sender As Object, ByVal e As EventArgs) Handles prgComponent.DataSourceChanged

        If prgComponent.SelectedObject Is Nothing Then
            Return
        End If

        Dim row = prgComponent.GetRowByCaption("位置")
        If row IsNot Nothing Then
            row.Visible = False
        End If
        If TypeOf prgComponent.SelectedObject Is GeneralWiring Then
            Dim generalWiring = DirectCast(prgComponent.SelectedObject, GeneralWiring)
            If generalWiring.Wiring2 Is Nothing Then
                Dim row2 = prgComponent.GetRowByCaption("配线2")
                row2.Visible = False
            End If

        ElseIf TypeOf prgComponent.SelectedObject Is DistributionBox Then
            Dim row3 = prgComponent.GetRowByCaption("高度(mm)")
            row3.Properties.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' The factor editor accepts digits, backspace (code 8) and one decimal point; with "1.5"
    ''' already typed, another "." is swallowed.
    ''' </summary>
    Private Sub ricboFactor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ricboFactor.KeyPress

        If e.KeyChar = "."c Then
            Dim txt = DirectCast(sender, TextEdit)

            ' The check looks at the whole text, so a "." inside selected text that would be
            ' overwritten still blocks a new one.
            If txt.Text.Contains(".") Then
                e.Handled = True
            End If
            Return
        End If


        ' In .NET, \d also matches non-ASCII Unicode decimal digits, so those are let through as
        ' well.
        If Regex.IsMatch(e.KeyChar, "\d") = False AndAlso Convert.ToInt32(e.KeyChar) <> 8 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' F11 inserts "()" and F12 inserts "【】" over the selection, then moves the caret back one so
    ''' it sits between the pair.
    ''' </summary>
    Private Sub riFormula_KeyDown(sender As Object, e As KeyEventArgs) Handles riTxtMultiple.KeyDown, riTxtWiringReserve.KeyDown, riTxtComponentName.KeyDown
        Dim txt = DirectCast(sender, TextEdit)

        Select Case e.KeyCode
            Case Keys.F11
                txt.SelectedText = "()"
                txt.SelectionStart -= 1

            Case Keys.F12
                txt.SelectedText = "【】"
                txt.SelectionStart -= 1

            Case Else
                ' Other keys return before Handled is set, so they reach the editor unchanged.
                Return
        End Select

        e.Handled = True
    End Sub

    ''' <summary>
    ''' An opening bracket, ASCII or fullwidth, is replaced by a full pair with the caret inside; a
    ''' fullwidth "（" gives the ASCII pair "()".
    ''' </summary>
    Private Sub riFormula_KeyPress(sender As Object, e As KeyPressEventArgs) Handles riTxtMultiple.KeyPress, riTxtWiringReserve.KeyPress, riTxtComponentName.KeyPress
        Dim txt = DirectCast(sender, TextEdit)

        Select Case e.KeyChar
            Case "("c, "（"c
                txt.SelectedText = "()"
                txt.SelectionStart -= 1
                e.Handled = True
            Case "["c
                txt.SelectedText = "[]"
                txt.SelectionStart -= 1
                e.Handled = True
            Case "【"c
                txt.SelectedText = "【】"
                txt.SelectionStart -= 1
                e.Handled = True
            Case "）"c
                ' A fullwidth closing parenthesis is turned into ASCII and still typed, since
                ' Handled stays False.
                e.KeyChar = ")"c
        End Select

    End Sub

    Private Sub riTxtWiringModel_KeyDown(sender As Object, e As KeyEventArgs) Handles riTxtWiringModel.KeyDown
        ' Spaces can never be typed into the wiring model editor.
        e.Handled = e.KeyCode = Keys.Space
    End Sub


    '''图形计算式编辑事件

    Private Sub riRtxFormula_KeyDown(sender As Object, e As KeyEventArgs) Handles riRtxFormula.KeyDown

        ' Enter is swallowed in the graphic formula editor; every other key except F11 and F12
        ' returns below without being handled.
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            Return
        ElseIf e.KeyCode = Keys.ShiftKey Then
            Return
        End If

        Dim careType As String = Nothing

        Select Case e.KeyCode
            Case Keys.F11
                careType = "()"

            Case Keys.F12
                careType = "【】"

        End Select

        If String.IsNullOrEmpty(careType) Then
            Return
        End If


        ' Same pairing as riFormula_KeyDown, but done through the rich edit document API.
        e.Handled = True

        Dim txt = DirectCast(sender, RichTextEdit)
        ' Relies on the editor hosting its RichEditControl as its first child control.
        Dim rtfFormula = DirectCast(txt.Controls(0), RichEditControl)

        rtfFormula.Document.Replace(rtfFormula.Document.Selection, careType)

        ' After Replace the selection ends after the inserted pair, so with an empty selection at
        ' 5, inserting "()" ends at 7 and the caret lands at 6, between the brackets.
        Dim endFg As Integer = rtfFormula.Document.Selection.End.ToInt
        rtfFormula.Document.CaretPosition = rtfFormula.Document.CreatePosition(endFg - 1)

    End Sub

    ''' <summary>
    ''' The character mapping matches riFormula_KeyPress; only the opening brackets are inserted
    ''' through the document, and the fullwidth ")" is converted and typed normally.
    ''' </summary>
    Private Sub riRtxFormula_KeyPress(sender As Object, e As KeyPressEventArgs) Handles riRtxFormula.KeyPress
        Dim careChar As String = Nothing

        Select Case e.KeyChar
            Case "("c, "（"c
                careChar = "()"
            Case "["c
                careChar = "[]"
            Case "【"c
                careChar = "【】"
            Case "）"c
                e.KeyChar = ")"c

        End Select

        If String.IsNullOrEmpty(careChar) Then
            Return
        End If

        e.Handled = True

        Dim txt = DirectCast(sender, RichTextEdit)
        Dim rtfFormula = DirectCast(txt.Controls(0), RichEditControl)

        rtfFormula.Document.Replace(rtfFormula.Document.Selection, careChar)

        Dim endFg As Integer = rtfFormula.Document.Selection.End.ToInt
        rtfFormula.Document.CaretPosition = rtfFormula.Document.CreatePosition(endFg - 1)


    End Sub

    ''' <summary>
    ''' Copies the collapsed state into the record; skipped while isOnRecoverExpandState is set, so
    ''' restoring saved states does not overwrite them.
    ''' </summary>
    Private Sub tlPhysicalQuantity_AfterCollapse(sender As Object, e As NodeEventArgs) Handles tlPhysicalQuantity.AfterCollapse
        If isOnRecoverExpandState Then
            Return
        End If

        Dim quantity = TryCast(tlPhysicalQuantity.GetDataRecordByNode(e.Node), PhysicalQuantity)
        If quantity IsNot Nothing Then
            quantity.Expanded = False
        End If
    End Sub

    ''' <summary>
    ''' The expand counterpart of the handler above, with the same guard.
    ''' </summary>
    Private Sub tlPhysicalQuantity_AfterExpand(sender As Object, e As NodeEventArgs) Handles tlPhysicalQuantity.AfterExpand
        If isOnRecoverExpandState Then
            Return
        End If

        Dim quantity = TryCast(tlPhysicalQuantity.GetDataRecordByNode(e.Node), PhysicalQuantity)
        If quantity IsNot Nothing Then
            quantity.Expanded = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the check-list tree for the focused row: group 0 lists graphic formulas and group 1
    ''' lists user formulas. Both groups and the grid are cleared first, so a non-component row
    ''' leaves them empty.
    ''' </summary>
    Private Sub tlPhyiscalQuantity_AfterFocusNode(ByVal sender As Object, ByVal e As NodeEventArgs) Handles tlPhysicalQuantity.AfterFocusNode
        SetEditButtonEnable()
        prgComponent.SelectedObject = Nothing
        Dim record As PhysicalQuantity = DirectCast(tlPhysicalQuantity.GetDataRecordByNode(e.Node), PhysicalQuantity)
        GetComponentTypes()
        Dim graphicId As String = Nothing
        tvwCheckList.Nodes(0).Nodes.Clear()
        tvwCheckList.Nodes(1).Nodes.Clear()

        If record Is Nothing OrElse record.IsComponentData = False Then
            Return
        End If

        ' Groups graphic ids by formatted formula and then by Multiple, so graphics sharing both
        ' end up on one line.
        Dim dirFormula As New Dictionary(Of String, Dictionary(Of Integer, List(Of String)))
        For Each item In record.SingleQuantityItem
            Dim formattedFormula As String = record.GetSingleQuantityFormattedFormula(item)
            If dirFormula.ContainsKey(formattedFormula) = False Then
                dirFormula.Add(formattedFormula, New Dictionary(Of Integer, List(Of String)))
            End If


            If dirFormula(formattedFormula).ContainsKey(item.Multiple) = False Then
                dirFormula(formattedFormula).Add(item.Multiple, New List(Of String))
            End If

            dirFormula(formattedFormula)(item.Multiple).Add(CStr(item.GraphicId))

            ' Ids build up as ",3,7"; Mid(..., 2) later drops the leading comma to give "3,7".
            graphicId &= "," & CStr(item.GraphicId)
        Next
        tvwCheckList.BeginUpdate()
        tvwCheckList.Nodes(0).Name = Mid(graphicId, 2)
        For Each kvpFormula In dirFormula

            For Each kvpMultiple In kvpFormula.Value
                Dim childkey As String = Nothing
                ' One root node per (formula, Multiple) pair, with the graphic count folded into
                ' its text. When the count is above 1, each graphic gets a count-1 child named by
                ' its id. The root's Name always holds the joined ids.
                Dim rootNode = tvwCheckList.Nodes(0).Nodes.Add(StringOperate.CombineFormula(kvpFormula.Key, kvpMultiple.Value.Count, kvpMultiple.Key))
                If kvpMultiple.Value.Count > 1 Then
                    Dim childNodeText = StringOperate.CombineFormula(kvpFormula.Key, 1, kvpMultiple.Key)
                    For Each graphicIdItem In kvpMultiple.Value
                        childkey &= "," & graphicIdItem
                        rootNode.Nodes.Add(childNodeText).Name = graphicIdItem

                    Next
                Else
                    childkey &= "," & kvpMultiple.Value(0)
                End If
                rootNode.Name = Mid(childkey, 2)

            Next
        Next

        tvwCheckList.Nodes(0).Expand()

        ' Holding Ctrl while focusing a row also selects its children and grandchildren.
        If e.Node.HasChildren AndAlso Control.ModifierKeys = Keys.Control Then
            For Each nodeRoot As TreeListNode In e.Node.Nodes
                nodeRoot.Selected = True
                If nodeRoot.HasChildren = False Then
                    Continue For
                End If
                For Each nodeChild As TreeListNode In nodeRoot.Nodes
                    nodeChild.Selected = True
                Next
            Next
        End If

        ' BeginUpdate is called after the early return, so every path that reaches it also reaches
        ' EndUpdate below.
        Dim lstFormula As String() = record.GetUserFormula
        For Each formulaItem In lstFormula
            tvwCheckList.Nodes(1).Nodes.Add(formulaItem)
        Next
        tvwCheckList.Nodes(1).Expand()
        tvwCheckList.EndUpdate()
    End Sub

    ''' <summary>
    ''' Only the name, wiring model, wiring count and unit columns reload the grid, and only for a
    ''' component row at top component level; any other row clears the grid.
    ''' </summary>
    Private Sub tlPhysicalQuantity_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles tlPhysicalQuantity.CellValueChanged
        If Not e.Column.Equals(tlcComponentName) AndAlso Not e.Column.Equals(tlcWiringModel) AndAlso Not e.Column.Equals(tlcWiringCount) AndAlso Not e.Column.Equals(tlcUnit) Then
            Return
        End If

        Dim record = DirectCast(tlPhysicalQuantity.GetDataRecordByNode(e.Node), PhysicalQuantity)

        If record.IsComponentData AndAlso (record.Parent Is Nothing OrElse DirectCast(record.Parent, PhysicalQuantity).IsComponentData = False) Then
            prgComponent.SelectedObject = record.QuantityItem.KindProject.GetComponent(record.PropertyId)
        Else
            prgComponent.SelectedObject = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Component rows show a computed name. In electrical projects the wiring column shows wiring
    ''' text, which requires the record to be an ElectricPhysicalQuantity.
    ''' </summary>
    Private Sub tlPhysicalQuantity_CustomColumnDisplayText(sender As Object, e As CustomColumnDisplayTextEventArgs) Handles tlPhysicalQuantity.CustomColumnDisplayText
        If e.Column.Equals(tlcComponentName) Then
            Dim record = TryCast(tlPhysicalQuantity.GetDataRecordByNode(e.Node), PhysicalQuantity)
            If record Is Nothing Then
                Return
            End If

            If record.IsComponentData = True Then
                e.DisplayText = record.GetDisplayName()
            End If

        ElseIf e.Column.Equals(tlcWiringModel) AndAlso _physicalQuantityItem.KindProject.SpecialityCategory = AzSpecialityCategory.电气工程 Then
            Dim record = TryCast(tlPhysicalQuantity.GetDataRecordByNode(e.Node), PhysicalQuantity)
            If record Is Nothing Then
                Return
            End If

            e.DisplayText = DirectCast(record, ElectricPhysicalQuantity).GetWiringDisplayText()
        End If
    End Sub

    ''' <summary>
    ''' Selected nodes keep the default colors.
    ''' </summary>
    Private Sub tlPhyiscalQuantity_CustomDrawNodeCell(ByVal sender As Object, ByVal e As CustomDrawNodeCellEventArgs) Handles tlPhysicalQuantity.CustomDrawNodeCell
        If e.Node.Selected Then
            Return
        End If

        Dim record = DirectCast(tlPhysicalQuantity.GetDataRecordByNode(e.Node), PhysicalQuantity)
        If record Is Nothing Then
            Return
        End If

        ' User-added component rows get their own color; a total of 0 or less turns the total cell
        ' red, and for wiring types a wiring quantity of 0 or less turns that cell red.
        If record.IsComponentData Then
            If record.IsUserAdd Then
                e.Appearance.BackColor = UserRowBackColor
            End If

            If e.Column.Equals(tlcTotal) Then

                If record.Total <= 0 Then
                    e.Appearance.BackColor = Color.Red
                End If
            ElseIf (record.ComponentType = AzComponentType.配线 OrElse record.ComponentType = AzComponentType.普通配线) AndAlso e.Column.Equals(tlcWiringQuantity) Then
                Dim phQuantity = DirectCast(record, ElectricPhysicalQuantity)
                If phQuantity.WiringQuantity <= 0 Then
                    e.Appearance.BackColor = Color.Red
                End If
            End If

        Else
            ' Both branches set the system color; the name of a deleted system is shown in light
            ' steel blue.
            If record.System Is Nothing Then
                e.Appearance.BackColor = SystemRowBackColor
            Else
                e.Appearance.BackColor = SystemRowBackColor
                If record.System.IsDelete AndAlso e.Column.Equals(tlcComponentName) Then
                    e.Appearance.ForeColor = Color.LightSteelBlue
                End If
            End If

        End If
    End Sub

End Class
End Namespace
