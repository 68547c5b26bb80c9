' Lists the decoration types of one class in a grid, can show the selected type's properties in a
' second grid, and fills two combo boxes with exterior-wall insulation types sorted by their
' attached-wall-material property. Adding, copying, deleting, editing and placing are not done in
' the form's handlers: each one sets funName and, for edits, the changed cell on the shared
' WqmDecorateTransaction, then raises the ExternalEvent created in Init, so Init must run first.
' One floating ComboBoxCol serves as the in-cell editor for both grids, and m_Cell with
' m_GridIndex records the cell it will write back to. Two boolean flags mute the value-changed
' handlers while the grids are refilled by code.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Public Class DecorateWqmForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set in Init, and every Revit lookup in the form reads it.
    ''' </summary>
    Private doc As Document = Nothing
    ''' <summary>
    ''' Maps type name to ElementId for insulation types offered in ComboBox1, meaning those whose
    ''' 依附墙体材质 is 所有墙体通用 or contains "砼墙-".
    ''' </summary>
    Public m_TypeIdColl_tq As Collection
    ''' <summary>
    ''' Same as above for ComboBox2, holding types whose 依附墙体材质 is 所有墙体通用 or contains "砌体墙-".
    ''' </summary>
    Public m_TypeIdColl_zq As Collection
    ''' <summary>
    ''' Shared, so a chosen name outlives this form instance, and UpdateData checks it again against
    ''' the rebuilt collections.
    ''' </summary>
    Public Shared m_selectTQWQM_ As String = ""  '选择的砼墙外墙面保温类型
    Public Shared m_selectZQWQM_ As String = ""  '选择的砖墙外墙面保温类型
    Public m_classId As Integer = 0
    Public m_className As String
    ''' <summary>
    ''' Maps type name to ElementId for the rows of TypeGrid. Name keys make a repeated name fail on
    ''' Add, and Button1 resolves the selected row through it.
    ''' </summary>
    Public m_TypeIdColl As Collection
    Public m_oldValue As String = "" '编辑前单元格中的值
    Public m_selectLevels As New List(Of Autodesk.Revit.DB.Level)  '选择的楼层组
    Public m_SelectTypeId As Autodesk.Revit.DB.ElementId  '选择的构件类型
    Public m_Mats As List(Of String)  '材质列表
    Public m_GridIndex As Integer = 1 '当前编辑的表格控件（1：构件列表）（2：属性列表）
    ''' <summary>
    ''' The cell ComboBoxCol is editing. When it is Nothing, leaving the combo writes nothing back.
    ''' </summary>
    Public m_Cell As System.Windows.Forms.DataGridViewCellEventArgs = Nothing
    ''' <summary>
    ''' While False, TypeGrid edits raise no transaction, which keeps programmatic row inserts from
    ''' reaching the handler.
    ''' </summary>
    Public m_bCellValueChangedMsg As Boolean = False
    ''' <summary>
    ''' Same guard for PropertyGrid, cleared while ReadOtherProperty refills it.
    ''' </summary>
    Public m_bCellValueChangedMsg_ As Boolean = False
    Public m_bShowProperty As Boolean = False  '是否显示属性栏
    Public m_PlanViewGenLevel As ElementId = Nothing
    Public m_Handler As WqmDecorateTransaction '用于创建构件
    Public m_ExEvent As ExternalEvent '用于创建构件的外部事件
    ''' <summary>
    ''' Starts in the collapsed 525x300 layout, the same one Button5 returns to. The handler gets a
    ''' back reference to the form so it can read the fields set here when the event runs, because
    ''' Revit document changes must run in a Revit API context.
    ''' </summary>
    Public Sub Init(ByVal doc As Document, ByVal classId As Integer)
        Me.Size = New System.Drawing.Size(525, 300)
        Me.SplitProperty.Panel2Collapsed = True
        m_Handler = New WqmDecorateTransaction
        m_Handler.ZsForm = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)

        Me.doc = doc
        m_TypeIdColl = New Collection
        m_classId = classId
    End Sub
    ''' <summary>
    ''' Rebuilds the insulation combos first, then refills TypeGrid and its name map from the types
    ''' of the given class, with change messages muted until the end.
    ''' </summary>
    Public Sub UpdateTypeGrid(ByVal classId As Integer)
        UpdateData()
        TypeGrid.Rows.Clear()
        m_TypeIdColl.Clear()

        Dim types As List(Of Autodesk.Revit.DB.Element) = Nothing
        types = Decorate.GetZsType(doc, classId)


        m_bCellValueChangedMsg = False
        Try
            For i As Integer = 0 To types.Count - 1
                ' Collection keys must be unique, so a second type with the same name is reported
                ' and skipped. The row index is the count added so far, which keeps the rows
                ' contiguous.
                If m_TypeIdColl.Contains(types(i).Name) Then
                    MsgBox("构件类型名称重复(" & types(i).Name & ")！", MsgBoxStyle.OkOnly, "提示：")
                    Continue For
                End If

                Dim row As Integer = m_TypeIdColl.Count
                TypeGrid.Rows.Insert(row)
                ' Column 0 holds the id as text, and the selection code converts it back with
                ' CInt.
                TypeGrid.Rows(row).Cells(0).Value = types(i).Id.ToString
                TypeGrid.Rows(row).Cells(1).Value = types(i).Name
                TypeGrid.Rows(row).Cells(2).Value = RevitDBOClass.GetPropertyValue(types(i), "描述", doc)
                ' The attached-wall-material column is filled only for the exterior wall face
                ' class.
                If classId = Decorate.wqmClassid Then
                    TypeGrid.Rows(row).Cells(3).Value = RevitDBOClass.GetPropertyValue(types(i), "依附墙体材质", doc)
                End If
                m_TypeIdColl.Add(types(i).Id, types(i).Name)
            Next
            ' Sorting by name happens before the previous selection is restored, so the match goes
            ' by id and not by position.
            TypeGrid.Sort(TypeGrid.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
            If (Not m_SelectTypeId Is Nothing) AndAlso TypeGrid.Rows.Count <> 0 Then
                For i As Integer = 0 To TypeGrid.Rows.Count - 1
                    If m_SelectTypeId.IntegerValue = CInt(TypeGrid.Rows(i).Cells(0).Value) Then
                        TypeGrid.Rows(i).Selected = True
                    End If
                Next
            Else
                ' With no earlier selection or an empty grid there is nothing to restore, and the
                ' flag is turned back on before the early exit.
                m_bCellValueChangedMsg = True
                Exit Sub
            End If

            ' An id of 0 or -1 means no real type. The first row after sorting is taken instead,
            ' so for names "B" and "A" that row is "A".
            If m_SelectTypeId.IntegerValue = 0 OrElse m_SelectTypeId.IntegerValue = -1 Then
                TypeGrid.Rows(0).Selected = True
                m_SelectTypeId = New Autodesk.Revit.DB.ElementId(CInt(TypeGrid.Rows(0).Cells(0).Value))
            End If

        Catch ex As Exception
            ' Any failure while filling is only reported, and the flag below is still restored.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "提示：")
        End Try

        m_bCellValueChangedMsg = True
    End Sub
    ''' <summary>
    ''' Rebuilds both insulation maps and combos from the exterior wall face types, classified by
    ''' 依附墙体材质.
    ''' </summary>
    Private Sub UpdateData()
        Me.m_TypeIdColl_tq.Clear()
        Me.m_TypeIdColl_zq.Clear()
        Me.ComboBox1.Items.Clear()
        Me.ComboBox2.Items.Clear()
        Me.ComboBox1.Text = ""
        Me.ComboBox1.Text = ""

        Dim types As List(Of Autodesk.Revit.DB.Element) = Nothing
        types = Decorate.GetZsType(doc, Decorate.wqmClassid)

        If Not types Is Nothing AndAlso types.Count <> 0 Then
            For Each type As Autodesk.Revit.DB.Element In types
                ' If a name is already in either map, the first type with that name wins.
                If Me.m_TypeIdColl_tq.Contains(type.Name) OrElse Me.m_TypeIdColl_zq.Contains(type.Name) Then
                    Continue For
                End If
                Dim strType As String = RevitDBOClass.GetPropertyValue(type, "依附墙体材质", doc)
                ' A general-purpose type appears in both lists. A value containing "砼墙-" goes only
                ' to ComboBox1 and one containing "砌体墙-" only to ComboBox2. Any other value is
                ' left out of both.
                If strType = "所有墙体通用" Then
                    Me.ComboBox1.Items.Add(type.Name)
                    Me.ComboBox2.Items.Add(type.Name)

                    Me.m_TypeIdColl_tq.Add(type.Id, type.Name)
                    Me.m_TypeIdColl_zq.Add(type.Id, type.Name)
                ElseIf strType.Contains("砼墙-") Then
                    Me.ComboBox1.Items.Add(type.Name)
                    Me.m_TypeIdColl_tq.Add(type.Id, type.Name)
                ElseIf strType.Contains("砌体墙-") Then
                    Me.ComboBox2.Items.Add(type.Name)
                    Me.m_TypeIdColl_zq.Add(type.Id, type.Name)
                End If
            Next
        End If

        ' With no stored choice, the first item is shown as text, but the shared field stays
        ' empty.
        If m_selectTQWQM_ = "" Then
            If Me.ComboBox1.Items.Count = 0 Then
                m_selectTQWQM_ = ""
                Me.ComboBox1.Text = ""
            Else
                Me.ComboBox1.Text = Me.ComboBox1.Items(0)
            End If
        Else
            ' A stored name that no longer exists in the rebuilt map is cleared, so a deleted type
            ' is never shown as selected.
            If Me.m_TypeIdColl_tq.Count = 0 OrElse Me.m_TypeIdColl_tq.Contains(m_selectTQWQM_) = False Then
                m_selectTQWQM_ = ""
                Me.ComboBox1.Text = ""
            Else
                Me.ComboBox1.Text = m_selectTQWQM_
            End If
        End If

        If m_selectZQWQM_ = "" Then
            If Me.ComboBox2.Items.Count = 0 Then
                m_selectZQWQM_ = ""
                Me.ComboBox2.Text = ""
            Else
                Me.ComboBox2.Text = Me.ComboBox2.Items(0)
            End If
        Else
            If Me.m_TypeIdColl_zq.Count = 0 OrElse Me.m_TypeIdColl_zq.Contains(m_selectZQWQM_) = False Then
                m_selectZQWQM_ = ""
                Me.ComboBox2.Text = ""
            Else
                Me.ComboBox2.Text = m_selectZQWQM_
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refills PropertyGrid for the selected type using the property list that
    ''' RevitDBOClass.m_GJPropertyColl holds under the type's 构件类型 value. If that class has no
    ''' entry, the grid stays empty.
    ''' </summary>
    Public Sub ReadOtherProperty()
        Me.PropertyGrid.Rows.Clear()
        If m_SelectTypeId Is Nothing Then Exit Sub

        Me.m_bCellValueChangedMsg_ = False
        Dim elem As Autodesk.Revit.DB.Element = doc.GetElement(m_SelectTypeId)
        Dim classname As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
        Dim index As Integer = 0
        If RevitDBOClass.m_GJPropertyColl IsNot Nothing Then
            If RevitDBOClass.m_GJPropertyColl.ContainsKey(classname) = True Then
                Dim PropertyColl As Collection = RevitDBOClass.m_GJPropertyColl(classname)
                If PropertyColl IsNot Nothing Then
                    For Each pInfo As PropertyData In PropertyColl
                        ' 构件类型 is the lookup key, and 描述 is already shown in TypeGrid column 2, so
                        ' both are hidden along with 所属房间.
                        If (pInfo.propertyName = "构件类型") Or (pInfo.propertyName = "所属房间") Then
                            Continue For
                        End If
                        If pInfo.propertyName = "描述" Then
                            Continue For
                        End If
                        ' Each class hides its own extra properties. For example, 屋面装饰 hides 屋面类型,
                        ' 底标高 and 底高度.
                        If classname = "内墙面" OrElse classname = "墙裙" OrElse classname = "外墙面" Then
                            If pInfo.propertyName = "依附墙体材质" OrElse pInfo.propertyName = "保温基层" Then
                                Continue For
                            End If
                        ElseIf classname = "梁侧装饰" Then
                            If pInfo.propertyName = "顶高度" OrElse pInfo.propertyName = "底高度" Then
                                Continue For
                            End If
                        ElseIf classname = "屋面装饰" Then
                            If pInfo.propertyName = "屋面类型" OrElse pInfo.propertyName = "底标高" OrElse pInfo.propertyName = "底高度" Then
                                Continue For
                            End If
                        ElseIf classname = "梁保温" Then
                            If pInfo.propertyName = "顶高度" OrElse pInfo.propertyName = "底高度" Then
                                Continue For
                            End If
                        End If

                        Dim value As String = RevitDBOClass.GetProperValue(elem, doc, pInfo.propertyName)
                        ' A missing value becomes an empty cell so the row is still listed.
                        If value Is Nothing Then
                            value = ""
                        End If
                        ' Rows are inserted at a running index, so the grid keeps the order of the
                        ' property collection.
                        PropertyGrid.Rows.Insert(index)
                        PropertyGrid.Rows(index).Cells(0).Value = pInfo.propertyName
                        PropertyGrid.Rows(index).Cells(1).Value = value
                        index = index + 1
                    Next
                End If
            End If
        End If
        m_bCellValueChangedMsg_ = True
    End Sub

    ''' <summary>
    ''' A header click (row -1) does nothing. Otherwise the row becomes the selection, and its id is
    ''' read back from column 0.
    ''' </summary>
    Private Sub TypeGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellClick
        If e.RowIndex = -1 Then
            Exit Sub
        End If
        TypeGrid.Rows(e.RowIndex).Selected = True
        m_SelectTypeId = New Autodesk.Revit.DB.ElementId(CInt(TypeGrid.Rows(e.RowIndex).Cells(0).Value))
        If m_bShowProperty Then
            ReadOtherProperty()
        End If


        ' These are recorded before the editor is shown, so its Leave handler writes into this
        ' cell of TypeGrid.
        m_Cell = e
        m_GridIndex = 1
        ' The column 3 drop-down offers 所有墙体通用 plus each distinct 墙体材质 found on masonry wall,
        ' concrete wall and 栏板 types.
        If e.ColumnIndex = 3 Then
            Me.ComboBoxCol.Items.Clear()
            Me.ComboBoxCol.Items.Add("所有墙体通用")

            Dim Elems1 As List(Of Element) = GetRevitElementClass.GetElementType(doc, "砌体外墙")
            Elems1.AddRange(GetRevitElementClass.GetElementType(doc, "砌体内墙"))
            Dim Elems2 As List(Of Element) = GetRevitElementClass.GetElementType(doc, "砼外墙")
            Elems2.AddRange(GetRevitElementClass.GetElementType(doc, "砼内墙"))
            Dim Elems3 As List(Of Element) = GetRevitElementClass.GetElementType(doc, "栏板")

            CBBItems(Elems1, "砌体墙")
            CBBItems(Elems2, "砼墙")
            CBBItems(Elems3, "栏板")
            ShowComboBox(e.RowIndex, e.ColumnIndex, 1)
        End If
        ' Column 4 offers only the two fixed choices for having or not having insulation.
        If e.ColumnIndex = 4 Then
            Me.ComboBoxCol.Items.Clear()
            Me.ComboBoxCol.Items.Add("无保温")
            Me.ComboBoxCol.Items.Add("有保温")
            ShowComboBox(e.RowIndex, e.ColumnIndex, 1)
        End If
    End Sub
    ''' <summary>
    ''' Puts the shared combo inside the chosen grid's Controls so that the cell rectangle, which is
    ''' relative to the grid, places it exactly over the cell. It starts with the cell's current
    ''' text, and Focus makes its Leave event fire when the user moves on.
    ''' </summary>
    Private Sub ShowComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, Optional ByVal GridIndex As Integer = 1)
        If GridIndex = 1 Then
            TypeGrid.Controls.Add(ComboBoxCol)
            ComboBoxCol.Left = TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
            ComboBoxCol.Top = TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
            ComboBoxCol.Width = TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
            ComboBoxCol.Height = TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height
            ComboBoxCol.Text = TypeGrid.Rows(RowIndex).Cells(ColumnIndex).Value
            ComboBoxCol.Visible = True
            ComboBoxCol.Focus()
        ElseIf GridIndex = 2 Then
            PropertyGrid.Controls.Add(ComboBoxCol)
            ComboBoxCol.Left = PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
            ComboBoxCol.Top = PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
            ComboBoxCol.Width = PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
            ComboBoxCol.Height = PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height
            ComboBoxCol.Text = PropertyGrid.Rows(RowIndex).Cells(ColumnIndex).Value
            ComboBoxCol.Visible = True
            ComboBoxCol.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Writing the cell raises CellValueChanged, so when the guard flag is on, the edit goes on to
    ''' the transaction handler.
    ''' </summary>
    Private Sub ExitComboBox(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal GridIndex As Integer)
        If GridIndex = 1 Then
            TypeGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        ElseIf GridIndex = 2 Then
            PropertyGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        End If
    End Sub
    '构造下拉列表
    Private Sub CBBItems(ByRef Elems As List(Of Element), ByRef WallT As String)
        ' Adds each non-empty 墙体材质 of the given types to ComboBoxCol. The Contains check lists a
        ' material shared by several lists only once.
        If Elems.Count = 0 OrElse Elems Is Nothing Then Return
        Dim strList As New List(Of String)

        For i As Integer = 0 To Elems.Count - 1
            ' A type whose material is blank adds nothing.
            If RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", doc) = "" OrElse RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", doc) = Nothing Then
            Else
                If ComboBoxCol.Items.Contains(RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", doc)) = False Then
                    ComboBoxCol.Items.Add(RevitDBOClass.GetPropertyValue(Elems(i), "墙体材质", doc))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only hides the editor. The value is written back in the Leave handler.
    ''' </summary>
    Private Sub ComboBoxCol_MouseLeave(sender As Object, e As EventArgs) Handles ComboBoxCol.MouseLeave
        ComboBoxCol.Visible = False
    End Sub

    Private Sub TypeGrid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles TypeGrid.CellBeginEdit
        ' Keeps the value from before the edit in m_oldValue.
        m_oldValue = TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
    End Sub
    ''' <summary>
    ''' The handler receives the event args and reads the row and column from them when the external
    ''' event runs.
    ''' </summary>
    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        If Me.m_bCellValueChangedMsg = False Then Exit Sub

        m_Handler.funName = "TypeGridValueChange"
        m_Handler.changeCell = e
        m_ExEvent.Raise()
    End Sub
    ''' <summary>
    ''' Keeps m_SelectTypeId and Decorate.m_TypeId in step with the highlighted row, so placement
    ''' uses the current selection.
    ''' </summary>
    Private Sub TypeGrid_SelectionChanged(sender As Object, e As EventArgs) Handles TypeGrid.SelectionChanged
        If TypeGrid.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        If TypeGrid.SelectedRows(0).Index = -1 Then  '单元格为编辑状态时焦点换为-1 ，此时不应该执行，否则后续添加构件默认类型会遇到问题
            Exit Sub
        End If
        ' A row without an id, such as a blank new row, is ignored.
        If TypeGrid.SelectedRows(0).Cells(0).Value Is Nothing Then '空行
            Exit Sub
        End If

        m_SelectTypeId = New Autodesk.Revit.DB.ElementId(CInt(TypeGrid.SelectedRows(0).Cells(0).Value))
        Decorate.m_TypeId = m_SelectTypeId

        If m_bShowProperty Then
            ReadOtherProperty()
        End If
    End Sub
    ''' <summary>
    ''' Reloads properties when the split container becomes visible while the property pane is on.
    ''' </summary>
    Private Sub SplitProperty_VisibleChanged(sender As Object, e As EventArgs) Handles SplitProperty.VisibleChanged
        If m_bShowProperty Then
            ReadOtherProperty()
        End If
    End Sub
    Private Sub TypeGrid_Paint(sender As Object, e As PaintEventArgs) Handles TypeGrid.Paint
        Using pen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(206, 206, 206))
            ' Width-1 and Height-1 keep the right and bottom border lines inside the drawable
            ' area.
            e.Graphics.DrawRectangle(pen, New System.Drawing.Rectangle(0, 0, Me.TypeGrid.Width - 1, Me.TypeGrid.Height - 1))
        End Using
    End Sub
    Private Sub PropertyGrid_Paint(sender As Object, e As PaintEventArgs) Handles PropertyGrid.Paint
        Using pen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(206, 206, 206))
            e.Graphics.DrawRectangle(pen, New System.Drawing.Rectangle(0, 0, Me.PropertyGrid.Width - 1, Me.PropertyGrid.Height - 1))
        End Using
    End Sub
    Private Sub PropertyGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles PropertyGrid.CellClick
        ' Only the value column (1) is editable, and only when a type is selected.
        If e.RowIndex = -1 OrElse e.ColumnIndex <> 1 Then Exit Sub
        If m_SelectTypeId Is Nothing Then Exit Sub

        Dim elem As Autodesk.Revit.DB.Element = doc.GetElement(m_SelectTypeId)

        Dim classname As String = RevitDBOClass.GetProperValue(elem, doc, "构件类型")
        Dim propertyName As String = PropertyGrid.Rows(e.RowIndex).Cells(0).Value
        ' Looks up the class's property collection by 构件类型, then the PropertyData by the row's
        ' property name.
        Dim PropertyColl As Collection = RevitDBOClass.m_GJPropertyColl(classname)
        Dim pDe As PropertyData = PropertyColl(propertyName)

        m_Cell = e
        m_GridIndex = 2
        Me.ComboBoxCol.Items.Clear()

        ' The editor's choices default to the property's own value list.
        If pDe.valueList IsNot Nothing AndAlso pDe.valueList.Count <> 0 Then
            For Each value As String In pDe.valueList
                Me.ComboBoxCol.Items.Add(value)
            Next
        End If

        ' For 依附墙体材质, the value list is replaced by the live wall material list, as in TypeGrid
        ' column 3.
        If propertyName = "依附墙体材质" Then
            Me.ComboBoxCol.Items.Clear()
            Me.ComboBoxCol.Items.Add("所有墙体通用")
            Dim Elems1 As List(Of Element) = GetRevitElementClass.GetElementType(doc, "砌体外墙")
            Elems1.AddRange(GetRevitElementClass.GetElementType(doc, "砌体内墙"))
            Dim Elems2 As List(Of Element) = GetRevitElementClass.GetElementType(doc, "砼外墙")
            Elems2.AddRange(GetRevitElementClass.GetElementType(doc, "砼内墙"))
            Dim Elems3 As List(Of Element) = GetRevitElementClass.GetElementType(doc, "栏板")
            CBBItems(Elems1, "砌体墙")
            CBBItems(Elems2, "砼墙")
            CBBItems(Elems3, "栏板")

        End If
        ShowComboBox(e.RowIndex, e.ColumnIndex, 2)
    End Sub

    ''' <summary>
    ''' Forwards a property edit only after the grid has finished filling and while a type is
    ''' selected.
    ''' </summary>
    Private Sub PropertyGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles PropertyGrid.CellValueChanged
        If Not Me.m_bCellValueChangedMsg_ Then Exit Sub

        If m_SelectTypeId Is Nothing Then Exit Sub

        m_Handler.PropertyChangeCell = e
        m_Handler.funName = "PropertyGridValueChange"
        m_ExEvent.Raise()
    End Sub

    Private Sub TypeGrid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellDoubleClick

    End Sub

    Private Sub TypeGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellEndEdit

    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        ' The new type is created by the handler inside the external event.
        m_Handler.funName = "AddType"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        ' Copy and delete work on the selected row, so they need one.
        If TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请选择一个构件类型", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If

        m_Handler.funName = "CopyType"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        If TypeGrid.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        m_Handler.funName = "DeleteType"
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Switches between the 300-high layout with the property pane collapsed and the 520-high
    ''' layout with it shown. Properties load after the pane opens.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If m_bShowProperty Then
            Me.Size = New System.Drawing.Size(525, 300)
            Me.SplitProperty.Panel2Collapsed = True
        Else
            Me.Size = New System.Drawing.Size(525, 520)
            Me.SplitProperty.Panel2Collapsed = False
        End If
        m_bShowProperty = Not m_bShowProperty

        If m_bShowProperty Then
            ReadOtherProperty()
        End If
    End Sub

    Private Sub ComboBoxCol_Leave(sender As Object, e As EventArgs) Handles ComboBoxCol.Leave
        ' Writes back once and then clears m_Cell, so a later Leave cannot overwrite the same cell
        ' again.
        If Not m_Cell Is Nothing Then
            ExitComboBox(m_Cell.RowIndex, m_Cell.ColumnIndex, m_GridIndex)
            m_Cell = Nothing
        End If
        ComboBoxCol.Visible = False

    End Sub

    ''' <summary>
    ''' Hides the editor after a pick while a cell is being edited. The value is committed through
    ''' m_Cell in the Leave handler.
    ''' </summary>
    Private Sub ComboBoxCol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCol.SelectedIndexChanged
        If Not m_Cell Is Nothing Then
            ComboBoxCol.Visible = False
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请先选择类型再布置！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        ' The type is resolved by the name in column 1 through the name map. Manual mode tells the
        ' placement code to draw by hand.
        Decorate.m_TypeId = CType(m_TypeIdColl(TypeGrid.SelectedRows(0).Cells(1).Value.ToString), ElementId)
        Decorate.m_drawType = DrawType.Manual
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' At least one insulation type must be chosen, and either one alone is enough.
        If Me.ComboBox1.Text = "" AndAlso Me.ComboBox2.Text = "" Then
            MsgBox("请先选择保温类型！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If

        ' Each combo is resolved on its own. Text not found in its map leaves that wall kind's
        ' insulation type as Nothing.
        If Me.m_TypeIdColl_tq.Count = 0 OrElse Not Me.m_TypeIdColl_tq.Contains(Me.ComboBox1.Text) Then
            Decorate.m_TypeId_tqbw = Nothing
        Else
            Decorate.m_TypeId_tqbw = CType(m_TypeIdColl_tq(Me.ComboBox1.Text), ElementId)
        End If
        If Me.m_TypeIdColl_zq.Count = 0 OrElse Not Me.m_TypeIdColl_zq.Contains(Me.ComboBox2.Text) Then
            Decorate.m_TypeId_zqbw = Nothing
        Else
            Decorate.m_TypeId_zqbw = CType(m_TypeIdColl_zq(Me.ComboBox2.Text), ElementId)
        End If

        ' Placement by floor uses the levels the user picks in SelectLevelForm, shown modally
        ' below.
        Decorate.m_drawType = DrawType.ForLevels

        Dim levels As New List(Of Autodesk.Revit.DB.Level)
        levels = RevitFloorClass.GetFloorLevels(doc)
        Dim sf As New GarsaFen.SelectLevelForm
        sf.Init(levels, doc)
        Dim sfResult As System.Windows.Forms.DialogResult = sf.ShowDialog
        If sfResult = Windows.Forms.DialogResult.OK Then
            '窗体显示为模式窗体，只有关闭后，才可执行后面代码
            '开始判断所选楼层
            For Each level As Autodesk.Revit.DB.Level In levels
                ' A level is chosen when its 楼层编号 equals the number in a checked item. For
                ' example, "第3层" split on "层" gives "第3", and removing "第" leaves "3".
                Dim LevelIndex As String = RevitDBOClass.GetPropertyValue(level, "楼层编号", doc)
                For k As Integer = 0 To sf.FloorList.CheckedItems.Count - 1
                    Dim arrFloor() As String = Split(sf.FloorList.CheckedItems(k).ToString, "层")   '第 X 层
                    Dim tempNum As String = arrFloor(0).Replace("第", "")
                    If tempNum = LevelIndex Then
                        m_selectLevels.Add(level)
                    Else
                        Continue For
                    End If
                Next
            Next

            ' The handler reads m_selectLevels and the Decorate type ids set above.
            m_Handler.funName = "CreateZS"
            m_ExEvent.Raise()

        ElseIf sfResult = Windows.Forms.DialogResult.Cancel Then
            ' On cancel the level list is emptied and no event is raised.
            m_selectLevels.Clear()
            Exit Sub
        End If

    End Sub
End Class
