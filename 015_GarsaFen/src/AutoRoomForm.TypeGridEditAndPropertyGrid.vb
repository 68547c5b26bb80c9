' Lets the user edit decoration-component types and their properties, and pick which rooms they
' apply to. Edits in TypeGrid and PropertyGrid do not change the Revit document here: the code
' sets m_Handler.funName, plus any cell arguments, and calls m_ExEvent.Raise so the handler does
' the work in Revit's external-event callback. One ComboBoxCol control is moved over whichever
' grid cell is being edited. m_Cell and m_GridIndex remember that cell, and leaving the combo
' writes its text back into the cell. PropertyGridValueChange checks each new value against rules
' for its component class, and only values it accepts raise the event. The m_clickCheck flag stops
' check-state cascades while the room tree is being rebuilt or bulk-toggled.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryClass
Imports ComponentFunctionLib.OtherClass
Imports RevitLibIxreVik
Imports RevitLibIxreVik.GetRevitElementClass
Imports RevitLibIxreVik.RevitDBOClass
Imports RevitLibIxreVik.RevitVersionClass

Partial Public Class AutoRoomForm
    Inherits System.Windows.Forms.Form

#Region "公共方法"
    '2020.03.26 删除选中的装饰构件
    Public Sub DeleteSelectZs(roomData As RoomSettingData, zsTypeId As ElementId)
        ' A Nothing type id returns before any lookup or prompt, so the Not Nothing test below
        ' always passes.
        If zsTypeId Is Nothing Then Exit Sub
        Dim delIdList As New List(Of ElementId)
        If Not zsTypeId Is Nothing Then
            ' Collects every placed element of this type in doc. Each one is kept only when its
            ' 所属房间 points at this room, so the same type placed in other rooms is not touched.
            Dim zsElems = GetElementByTypeId(doc, zsTypeId)
            Dim roomName As String
            If Not zsElems Is Nothing AndAlso zsElems.Count <> 0 Then
                For Each zsElem As Element In zsElems
                    ' An element whose 所属房间 value is empty is skipped entirely.
                    roomName = GetPropertyValue(zsElem, "所属房间", doc)
                    If roomName <> "" Then
                        ' The 所属房间 value holds the room name or the room's integer element id.
                        ' An element is deleted when that name, or the 名称 of the room with that
                        ' id, equals roomData.Name.
                        If roomName = roomData.Name Then
                            delIdList.Add(zsElem.Id)
                            Continue For
                        End If
                        Dim roomId As Integer
                        ' A value that neither matched the name nor parses as an integer is
                        ' dropped. For example, "卧室" when roomData.Name is "客厅" continues here,
                        ' while "12345" goes on to look up element 12345.
                        If Not Integer.TryParse(roomName, roomId) Then Continue For
                        Dim room As Element = doc.GetElement(New ElementId(roomId))
                        If room Is Nothing Then Continue For
                        Dim nameParam = GetElemParameter(room, "名称")
                        If nameParam IsNot Nothing AndAlso nameParam.AsString = roomData.Name Then delIdList.Add(zsElem.Id)
                    End If
                Next
            End If
        End If
        Dim res As MsgBoxResult
        ' When nothing matched, no prompt is shown and no transaction is opened.
        If delIdList.Count = 0 Then Exit Sub
        ' The user answers once for the whole batch; answering No leaves every matched element in
        ' place.
        res = MsgBox("该房间内已布置此构件，是否删除房间内的此类构件？", MsgBoxStyle.YesNo, "提示")
        If res = MsgBoxResult.Yes Then
            ' Revit only allows document changes inside a transaction. All matched elements are
            ' deleted under one transaction and committed together.
            Dim tran As New Transaction(doc, "DeleteZs")
            tran.Start()
            For Each id As ElementId In delIdList
                doc.Delete(id)
            Next
            tran.Commit()
        End If
    End Sub

    Private Sub TypeGrid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles TypeGrid.CellBeginEdit
        ' Saves the cell's text as it was before editing into m_oldValue.
        m_oldValue = CStr(TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
    End Sub

    Private Sub TypeGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellEndEdit
    End Sub

    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        ' Changes only go on to the handler while m_bCellValueChangedMsg is set. funName and
        ' changeCell must be assigned before Raise, because the handler reads them when Revit
        ' later runs the callback.
        If m_bCellValueChangedMsg Then
            m_Handler.funName = "TypeGridValueChange"
            m_Handler.changeCell = e
            m_ExEvent.Raise()
        End If
    End Sub

    Private Sub ComboBoxCol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCol.SelectedIndexChanged
        ' Picking an item only hides the combo. The chosen text reaches the cell through
        ' ExitComboBox, called from ComboBoxCol_Leave.
        If Not m_Cell Is Nothing Then
            ComboBoxCol.Visible = False
        End If
    End Sub

    Private Sub ComboBoxCol_Leave(sender As Object, e As EventArgs) Handles ComboBoxCol.Leave
        ' Writes back only while a target cell is pending. Clearing m_Cell afterwards means a
        ' later Leave cannot write to that cell again.
        If Not m_Cell Is Nothing Then
            ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex, m_GridIndex)
            m_Cell = Nothing
        End If
        ' PropertyGrid_CellClick switches the combo to DropDownList for some yes/no properties, so
        ' the style is reset here to allow free typing the next time it is shown.
        ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
        ComboBoxCol.Visible = False
    End Sub

    Private Sub ComboBoxCol_MouseLeave(sender As Object, e As EventArgs) Handles ComboBoxCol.MouseLeave
    End Sub

    Private Sub ShowComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, Optional GridIndex As Integer = 1)

        ' The combo is added to the target grid's Controls so its Left and Top are in that grid's
        ' coordinates. It is then sized to the cell's full display rectangle. GridIndex 1 means
        ' TypeGrid, 2 means PropertyGrid, and any other value does nothing.
        If GridIndex = 1 Then
            Me.TypeGrid.Controls.Add(ComboBoxCol)
            ComboBoxCol.Left = TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
            ComboBoxCol.Top = TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
            ComboBoxCol.Width = TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
            ComboBoxCol.Height = TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height
            ' The combo starts with the cell's current text, so leaving it without a change writes
            ' that same text back.
            ComboBoxCol.Text = CStr(TypeGrid.Rows(RowIndex).Cells(ColumnIndex).Value)
            ComboBoxCol.Visible = True
            ComboBoxCol.Focus()
        ElseIf GridIndex = 2 Then
            Me.PropertyGrid.Controls.Add(ComboBoxCol)
            ComboBoxCol.Left = PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
            ComboBoxCol.Top = PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
            ComboBoxCol.Width = PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
            ComboBoxCol.Height = PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height
            ComboBoxCol.Text = CStr(PropertyGrid.Rows(RowIndex).Cells(ColumnIndex).Value)
            ComboBoxCol.Visible = True
            ComboBoxCol.Focus()
        End If
    End Sub

    Private Sub ExitComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal GridIndex As Integer)
        ' Setting Value raises the grid's CellValueChanged handler, which is how a combo edit
        ' reaches validation and the external event.
        If GridIndex = 1 Then
            TypeGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        ElseIf GridIndex = 2 Then
            PropertyGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        End If
    End Sub

    Private Sub BtnCopyRoomSet_Click(sender As Object, e As EventArgs) Handles BtnCopyRoomSet.Click
        ' The copy itself runs in the handler under the "CopyRoomSet" request.
        m_Handler.funName = "CopyRoomSet"
        m_ExEvent.Raise()
    End Sub

    Private Sub AutoRoomForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing the form sends a "CloseForm" request so the handler can react after the window
        ' is gone.
        m_Handler.funName = "CloseForm"
        m_ExEvent.Raise()
    End Sub

    Private Sub LevelComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LevelComboBox.SelectedIndexChanged
        If LevelComboBox.SelectedItem Is Nothing Then Exit Sub
        TreeViewRoom.ExpandAll()
        ' Root node 0 is kept and only its children are rebuilt for the chosen level.
        Dim topNode = TreeViewRoom.Nodes(0)
        topNode.Nodes.Clear()
        m_clickCheck = True '修改方式，防止每加一个节点就判断
        ' "全部" lists every name in m_roomTypes. Any name without an entry gets a default
        ' RoomSettingData, keyed by that name in Decorate.m_roomDataCol, so later lookups by name
        ' succeed.
        If LevelComboBox.Text = "全部" Then
            For Each name As String In m_roomTypes
                Dim newNode As TreeNode = topNode.Nodes.Add(name)
                newNode.Checked = True
                If Not Decorate.m_roomDataCol.Contains(name) Then
                    Dim roomData As New RoomSettingData
                    roomData.Name = name
                    Decorate.m_roomDataCol.Add(roomData, name)
                End If
            Next
        Else
            Dim curLevel As Level = Nothing
            ' The level is matched by its display name, and the first match wins.
            For Each lev As Level In m_levels
                If lev.Name = LevelComboBox.Text Then
                    curLevel = lev
                    Exit For
                End If
            Next
            If curLevel Is Nothing Then Exit Sub
            '2019.12.23 如果该标高没有房间直接跳出
            Dim rooms = GetRooms(doc, curLevel)
            If rooms Is Nothing OrElse rooms.Count = 0 Then TreeViewRoomZS.Nodes.Clear()
            ' Builds a list of distinct room names. For example, rooms named 卧室, 卧室 and 厨房 give
            ' 卧室, 厨房.
            Dim newNameCol As New List(Of String)
            For Each room As Room In rooms
                Dim roomName = GetElemParameter(room, "名称").AsString
                If newNameCol.Count = 0 Then
                    newNameCol.Add(roomName)
                Else
                    If Not newNameCol.Contains(roomName) Then newNameCol.Add(roomName)
                End If
            Next  '找出所有房间名称，新建房间名称集合
            '没有房间时，显示所有设置的房间名称
            If Decorate.m_roomDataCol.Count > 0 Then
                ' A VB Collection is 1-based, hence 1 To Count. Settings with bCreate "1" are
                ' listed even when no room of that name exists on this level.
                For i As Integer = 1 To Decorate.m_roomDataCol.Count
                    Dim roomInfo As RoomSettingData = Decorate.m_roomDataCol.Item(i)
                    If Not newNameCol.Contains(roomInfo.Name) Then
                        If roomInfo.bCreate = "1" Then
                            newNameCol.Add(roomInfo.Name)
                        End If
                    End If
                Next
            End If
            '从设置信息中添加房间
            If newNameCol.Count = 0 Then Exit Sub
            For Each name As String In newNameCol
                Dim newNode As TreeNode = topNode.Nodes.Add(name)
                newNode.Checked = True
            Next
        End If
        ' Re-enables AfterCheck handling once every node has been added with Checked = True.
        m_clickCheck = False

        ' Sets the root's check mark from its children after the bulk add.
        RefreshNodeState()

        ' Selects the first room, then its first decoration class, and fills TypeGrid for that
        ' class so the form opens with a type already selected.
        If TreeViewRoom.Nodes(0).Nodes.Count > 0 Then
            TreeViewRoom.SelectedNode = TreeViewRoom.Nodes(0).FirstNode
            UpdateRoomZsTree(TreeViewRoom.SelectedNode.Text)
            If TreeViewRoomZS.Nodes.Count > 0 Then
                TreeViewRoomZS.SelectedNode = TreeViewRoomZS.Nodes(0).FirstNode
                m_selectZsClassName = TreeViewRoomZS.SelectedNode.Name
                UpdateTypeGrid(TreeViewRoomZS.SelectedNode.Name, "")
                If TypeGrid.RowCount <> 0 Then
                    ' Column 0 of TypeGrid holds the type's integer element id, which becomes
                    ' m_SelectTypeId.
                    m_SelectTypeId = New ElementId(CInt(TypeGrid.Rows(0).Cells(0).Value))
                End If
            End If
        Else
            ' With no rooms listed, the type grid and m_TypeIdColl are cleared so types from the
            ' previous level do not remain.
            TypeGrid.Rows.Clear()
            m_TypeIdColl.Clear()
        End If
    End Sub

    Private Sub PropertyGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles PropertyGrid.CellClick
        ' Acts only on the value column (index 1) and skips the header row (-1). The PropertyData
        ' is found in m_GJPropertyColl by the type's 构件类型 and then by the property name.
        If e.RowIndex <> -1 AndAlso e.ColumnIndex = 1 Then
            If m_SelectTypeId Is Nothing Then Exit Sub
            Dim typeElem As Element = doc.GetElement(m_SelectTypeId)
            Dim zsClassName = GetProperValue(typeElem, doc, "构件类型")
            Dim propertyName As String = CStr(PropertyGrid.Rows(e.RowIndex).Cells(0).Value)
            ' oldValue is what PropertyGridValueChange compares against to spot an unchanged
            ' value, and what it restores when a 厚度 entry is rejected.
            oldValue = CStr(PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
            ' The grid label 保温厚度mm maps to the key 厚度 in the property collection;
            ' PropertyGridValueChange applies the same mapping.
            If propertyName = "保温厚度mm" Then
                propertyName = "厚度"
            End If
            Dim tempColl As Collection = m_GJPropertyColl(zsClassName)
            Dim [property] As PropertyData = tempColl(propertyName)
            ' These two properties are limited to their list values through DropDownList;
            ' ComboBoxCol_Leave restores DropDown afterwards.
            If propertyName = "是否为轮廓编辑" Or propertyName = "是否为拆分装饰" Then
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDownList
            End If
            ' m_Cell and m_GridIndex = 2 tell ComboBoxCol_Leave which grid and cell to write back
            ' to.
            m_Cell = e
            m_GridIndex = 2
            ComboBoxCol.Items.Clear()
            If Not [property].valueList Is Nothing AndAlso [property].valueList.Count <> 0 Then
                For Each item As String In [property].valueList
                    ComboBoxCol.Items.Add(item)
                Next
            End If
            ShowComboBox(e.RowIndex, e.ColumnIndex, 2)
        End If
    End Sub

    Private Sub PropertyGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles PropertyGrid.CellValueChanged
        ' Property edits have their own flag, m_bCellValueChangedMsg_, separate from the TypeGrid
        ' flag. The handler is only asked when validation returns True, and it reads
        ' PropertyChangeCell.
        If m_bCellValueChangedMsg_ = False Then Exit Sub
        If m_SelectTypeId Is Nothing Then Exit Sub
        If PropertyGridValueChange(e) = True Then
            m_Handler.funName = "PropertyGridValueChange"
            m_Handler.PropertyChangeCell = e
            m_ExEvent.Raise()
        End If
    End Sub

    Public Function PropertyGridValueChange(e As DataGridViewCellEventArgs) As Boolean
        ' Returns True when the new value is accepted. On rejection it shows a message, writes an
        ' earlier value back into the cell, and returns False. Rules are chosen by the type's
        ' 构件类型: 天棚/踢脚线/墙裙, 楼地面 and 内墙面 have their own rules, and every other class goes to
        ' InspectValue.
        Dim typeElem As Element = doc.GetElement(m_SelectTypeId)
        Dim propertyName As String = CStr(PropertyGrid.Rows(e.RowIndex).Cells(0).Value)
        Dim propertyValue As String = CStr(PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
        If propertyName = "保温厚度mm" Then
            propertyName = "厚度"
        End If
        Dim zsClassName = GetProperValue(typeElem, doc, "构件类型")
        Dim tempColl As Collection = m_GJPropertyColl(zsClassName)
        Dim [property] As PropertyData = tempColl(propertyName)
        Dim valueList As String() = [property].valueList

        ' An unchanged value returns False, so no external event is raised for a click that edits
        ' nothing.
        If propertyValue = oldValue Then
            Return False
        End If
        If zsClassName = "天棚" Or zsClassName = "踢脚线" Or zsClassName = "墙裙" Then
            ' Free-text properties are accepted without any check.
            If propertyName = "做法描述" OrElse propertyName = "备注" OrElse propertyName = "显示类型" Then
                GoTo Ending
            ElseIf propertyName.Contains("是否") Then
                If Not valueList Is Nothing Then
                    For Each item As String In valueList
                        If item = propertyValue Then GoTo Ending
                    Next
                End If
                MsgBox("输入格式有误，请重新输入", vbInformation, "提示")
                PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                Return False
            ElseIf propertyName = "厚度" Then
                ' Any number above zero passes, for example 12.5. "0" or "-5" is rejected, and the
                ' cell is reset to oldValue rather than the element's stored value.
                If propertyValue <> "" AndAlso IsNumeric(propertyValue) AndAlso CDbl(propertyValue) > 0 Then
                Else
                    MsgBox("请输入正整数！", vbOKOnly, "提示")
                    PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = oldValue
                    Return False
                End If
            End If

            ' 厚度 values that passed, and all other properties, are accepted if they match a list
            ' entry or are numeric. For example, "abc" not in the list is rejected and the cell is
            ' reloaded from the element.
            If Not valueList Is Nothing Then
                For Each item As String In valueList
                    If item = propertyValue Then GoTo Ending
                Next
            End If
            If propertyValue <> "" AndAlso IsNumeric(propertyValue) Then
                GoTo Ending
            End If
            MsgBox("输入格式有误，请重新输入", vbInformation, "提示")
            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
            Return False
        ElseIf zsClassName = "楼地面" Then
            If propertyName = "底高度" Then
                ' 底高度 accepts the keywords 同板顶, 随板顶 or 层底标高, a plain number, or 层底标高 followed by a
                ' signed offset. "层底标高+200" strips to "+200", which IsNumeric accepts, while
                ' "层底标高abc" leaves "abc" and is rejected.
                If propertyValue = "同板顶" OrElse propertyValue = "随板顶" OrElse propertyValue = "层底标高" Then
                ElseIf IsNumeric(propertyValue) Then
                ElseIf propertyValue.Contains("层底标高") Then
                    Dim curProValue = propertyValue.Replace("层底标高", "")
                    If Not IsNumeric(curProValue) Then
                        MsgBox("请输入具体数值，同板顶，层底标高±数值，比如200，同板顶，层底标高+200，层底标高-200", MsgBoxStyle.OkOnly, "提示")
                        PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                        Return False
                    End If
                Else
                    MsgBox("请输入具体数值，同板顶，层底标高±数值，比如200，同板顶，层底标高+200，层底标高-200", MsgBoxStyle.OkOnly, "提示")
                    PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                    Return False
                End If
                GoTo Ending
            ElseIf propertyName = "做法描述" OrElse propertyName = "备注" OrElse propertyName = "显示类型" Then
                GoTo Ending
            ElseIf propertyName.Contains("是否") Then
                If Not valueList Is Nothing Then
                    For Each item As String In valueList
                        If item = propertyValue Then GoTo Ending
                    Next
                End If
                MsgBox("输入格式有误，请重新输入", vbInformation, "提示")
                PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                Return False
            End If

            If Not valueList Is Nothing Then
                For Each item As String In valueList
                    If item = propertyValue Then GoTo Ending
                Next
            End If
            ' propNum stays at or below zero unless the text parses, so the value must be numeric
            ' and positive. The cell is rewritten with the parsed Double, so "050" becomes 50.
            Dim propNum As Double = -1
            Double.TryParse(propertyValue, propNum)
            If propertyValue <> "" AndAlso IsNumeric(propertyValue) AndAlso propNum > 0 Then
                PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = propNum
                GoTo Ending
            End If
            MsgBox("输入格式有误", vbInformation, "提示")
            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
            Return False
        ElseIf zsClassName = "内墙面" Then
            ' A numeric 顶高度 must be above the stored 底高度, but only when 底高度 is itself numeric.
            ' With 底高度 0, "0" is rejected and "2800" is accepted.
            If propertyName = "顶高度" Then
                If propertyValue <> "" AndAlso IsNumeric(propertyValue) Then
                    Dim bottomValue As String = GetPropertyValue(typeElem, "底高度", doc)
                    If IsNumeric(bottomValue) Then
                        If CDbl(propertyValue) <= CDbl(bottomValue) Then
                            MsgBox("顶高度要高于底高度！", MsgBoxStyle.OkOnly, "提示")
                            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                            Return False
                        End If
                    End If
                Else
                    ' A non-numeric 顶高度 is accepted only when it matches a valueList entry.
                    If Not valueList Is Nothing Then
                        For Each item As String In valueList
                            If item = propertyValue Then GoTo Ending
                        Next
                    End If
                    MsgBox("请输入数字！", MsgBoxStyle.OkOnly, "提示")
                    PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                End If
            ElseIf propertyName = "底高度" Then
                ' Mirror of the 顶高度 rule: a numeric 底高度 must be below the stored 顶高度 when that
                ' value is numeric.
                If propertyValue <> "" AndAlso IsNumeric(propertyValue) Then
                    Dim topValue As String = GetPropertyValue(typeElem, "顶高度", doc)
                    If IsNumeric(topValue) Then
                        If CDbl(propertyValue) >= CDbl(topValue) Then
                            MsgBox("顶高度要高于底高度！", MsgBoxStyle.OkOnly, "提示")
                            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                            Return False
                        End If
                    End If
                Else
                    If Not valueList Is Nothing Then
                        For Each item As String In valueList
                            If item = propertyValue Then GoTo Ending
                        Next
                    End If
                    MsgBox("请输入数字！", MsgBoxStyle.OkOnly, "提示")
                    PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                End If
            ElseIf propertyName = "厚度" Then
                If propertyValue <> "" AndAlso IsNumeric(propertyValue) Then
                Else
                    MsgBox("请输入数字！", MsgBoxStyle.OkOnly, "提示")
                    PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                End If
            Else
                If propertyName = "做法描述" OrElse propertyName = "备注" OrElse propertyName = "显示类型" Then
                    GoTo Ending
                End If

                If propertyName.Contains("是否") Then
                    If Not valueList Is Nothing Then
                        For Each item As String In valueList
                            If item = propertyValue Then GoTo Ending
                        Next
                    End If
                    MsgBox("输入格式有误，请重新输入", vbInformation, "提示")
                    PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                    Return False
                End If
                ' 防水材料层 may be left empty or set to a valueList entry; any other text is rejected.
                If propertyName = "防水材料层" Then
                    If propertyValue = "" Then GoTo Ending
                    If Not valueList Is Nothing Then
                        For Each item As String In valueList
                            If item = propertyValue Then GoTo Ending
                        Next
                    End If
                    MsgBox("输入格式有误，请重新输入", vbInformation, "提示")
                    PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                    Return False
                End If


                If Not valueList Is Nothing Then
                    For Each item As String In valueList
                        If item = propertyValue Then GoTo Ending
                    Next
                End If
                If propertyValue <> "" AndAlso IsNumeric(propertyValue) Then
                    GoTo Ending
                End If
                MsgBox("输入格式有误，请重新输入", vbInformation, "提示")
                PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                Return False
            End If
        Else
            ' Classes without their own rules are checked by InspectValue, which is keyed on
            ' DecorateForm.m_className.
            If Not InspectValue(DecorateForm.m_className, propertyName, propertyValue) Then
                PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = GetPropertyValue(typeElem, propertyName, doc)
                Return False
            End If
        End If
' Every accepted path jumps here to return True.
Ending:
        Return True
    End Function

    Private Sub RefreshNodeState()
        '判断节点选中状态
        Dim curNumb As Integer = 0
        ' The root is checked only when all children are checked. With zero children, both counts
        ' are 0, so the root ends up checked.
        For i As Integer = 0 To TreeViewRoom.Nodes(0).Nodes.Count - 1
            If TreeViewRoom.Nodes(0).Nodes(i).Checked Then curNumb += 1
        Next
        If curNumb = TreeViewRoom.Nodes(0).Nodes.Count Then
            TreeViewRoom.Nodes(0).Checked = True
        Else
            TreeViewRoom.Nodes(0).Checked = False
        End If
    End Sub

    Private Sub TreeViewRoom_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeViewRoom.AfterCheck
        '0 选中节点与子节点相同
        If m_clickCheck Then Exit Sub
        m_clickCheck = True
        ' Toggling the root copies its state to all children, while toggling a child only
        ' recomputes the root.
        If e.Node.Level = 0 Then
            If e.Node.Checked Then
                '下级所有节点都设为选中
                For Each node As TreeNode In e.Node.Nodes
                    node.Checked = True
                Next
            Else
                For Each node As TreeNode In e.Node.Nodes
                    node.Checked = False
                Next
            End If
        Else
            RefreshNodeState()
        End If
        m_clickCheck = False
    End Sub

    Private Sub TreeViewRoom_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewRoom.AfterSelect
        '选中后变色
        TreeViewRoom.Nodes(0).BackColor = System.Drawing.Color.White
        For Each node As TreeNode In TreeViewRoom.Nodes(0).Nodes
            node.BackColor = System.Drawing.Color.White
        Next
        e.Node.BackColor = System.Drawing.Color.DodgerBlue
        Dim selectNodeName As String = e.Node.Text
        ' Reloads the decoration tree for the chosen room and stores its name in
        ' m_Handler.SelectRoomName for later external-event requests.
        UpdateRoomZsTree(selectNodeName)
        m_Handler.SelectRoomName = TreeViewRoom.SelectedNode.Text
    End Sub
#End Region
End Class
