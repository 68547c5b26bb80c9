' A Revit form for managing wall insulation types and placing them, with one tab for concrete-wall
' insulation and one for brick-wall insulation. The type grid lists the element types of the
' active tab's class, and an optional property panel lists the selected type's editable
' properties. Every change to the model runs through one ExternalEvent: each UI action stores an
' action name, and sometimes the edited cell, on the shared BaoWenEx handler, then raises the
' event so Revit runs the handler in API context. Grid refills turn off the value-changed flags so
' that writes made by code are not taken as user edits.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit
Imports ComponentFunctionLib.Decorate
Imports System.Collections.Generic
Imports System.ComponentModel
Imports RevitLibIxreVik

Public Class BaoWenForm
    Private doc As Document = Nothing
    ''' <summary>
    ''' Shared fields live for the whole session, not one form instance, so a new form restores the
    ''' previous combo choices through UpdateData.
    ''' </summary>
    Public Shared m_selectTQBM As String = ""
    Public Shared m_selectZQBM As String = ""
    Public Shared m_selectTQBM_ As String = ""
    Public Shared m_selectZQBM_ As String = ""
    Public m_className As String
    ''' <summary>
    ''' Maps type name to ElementId for the active tab. The key is the name, so Button1_Click turns
    ''' the selected row's name back into its id.
    ''' </summary>
    Public m_TypeIdColl As Collection
    ''' <summary>
    ''' Name-to-id maps behind ComboBox1 and ComboBox2, which are used by level-based placement in
    ''' Button3_Click.
    ''' </summary>
    Public m_TypeIdColl_tq As Collection
    Public m_TypeIdColl_zq As Collection
    ''' <summary>
    ''' Value of the property cell when the overlay combo was opened. PropertyGridValueChange
    ''' compares against it and writes it back on rejection; m_oldValue does the same job for the
    ''' type grid.
    ''' </summary>
    Dim oldValue As String = ""
    Public m_oldValue As String = ""
    Public m_SelectTypeId As ElementId = Nothing
    Public m_selectLevels As New List(Of Level)
    ''' <summary>
    ''' Tells ExitComboBox which grid the shared overlay combo writes to: 1 is TypeGrid, 2 is
    ''' PropertyGrid.
    ''' </summary>
    Dim m_GridIndex As Integer = 2

    Public m_Cell As DataGridViewCellEventArgs = Nothing
    ''' <summary>
    ''' While False, TypeGrid_CellValueChanged ignores changes; the suffixed flag does the same for
    ''' PropertyGrid. Each is turned off only while its grid is refilled.
    ''' </summary>
    Public m_bCellValueChangedMsg As Boolean = False
    Public m_bCellValueChangedMsg_ As Boolean = False
    Public m_bShowProperty As Boolean = False
    Public m_Handler As BaoWenEx
    Public m_ExEvent As ExternalEvent
    Public m_classId As Integer = 0
    Public m_bIn As Boolean = True '内保温
    Public changeCell As DataGridViewCellEventArgs

    ''' <summary>
    ''' Must run before the form is shown, because it creates the handler and the ExternalEvent that
    ''' every button uses. The handler gets a back-reference to this form.
    ''' </summary>
    Public Sub Init(doc As Document, classId As Integer)
        Me.Size = New Size(470, 300)
        Me.SplitProperty.Panel2Collapsed = True
        m_Handler = New BaoWenEx
        m_Handler.BaoWenForm = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)

        Me.doc = doc
        m_TypeIdColl = New Collection
        m_TypeIdColl_tq = New Collection
        m_TypeIdColl_zq = New Collection
        ' Starts on the concrete-wall class, in step with m_className set below.
        m_classId = tqbwClassid

        Me.Text = "布置保温"
        GroupBox1.Text = "保温 布置"
        TextBox1.Text = m_selectTQBM
        m_className = "砼墙保温"


        UpdateTypeGrid(m_classId)

        ' The grid is sorted during the refill, so row 0 is the type whose name sorts first.
        If TypeGrid.RowCount <> 0 Then
            m_SelectTypeId = New ElementId(CType(TypeGrid.Rows(0).Cells(0).Value, Integer))
        End If
    End Sub

    ''' <summary>
    ''' Refills the combo boxes, then the type grid for classId. A null or empty type list exits
    ''' after the clear, which leaves the grid and m_TypeIdColl empty.
    ''' </summary>
    Public Sub UpdateTypeGrid(classId As Integer)
        UpdateData()
        TypeGrid.Rows.Clear()
        Me.m_TypeIdColl.Clear()
        Dim lst As List(Of Element) = Nothing
        lst = GetZsType(Me.doc, classId)
        If lst Is Nothing Then Exit Sub
        If lst.Count = 0 Then Exit Sub
        '刷新表格
        Me.m_bCellValueChangedMsg = False
        Try
            For i As Integer = 0 To lst.Count - 1
                '不同墙类型下，类型名不能重复
                If m_TypeIdColl.Contains(lst(i).Name) Then
                    MsgBox("构件类型名称重复(" + lst(i).Name + ")！", vbOKOnly, "提示：")
                Else
                    TypeGrid.Rows.Insert(i)
                    TypeGrid.Rows(i).Cells(0).Value = lst(i).Id.ToString
                    TypeGrid.Rows(i).Cells(1).Value = lst(i).Name
                    TypeGrid.Rows(i).Cells(2).Value = RevitDBOClass.GetPropertyValue(lst(i), "描述", doc)

                    m_TypeIdColl.Add(lst(i).Id, lst(i).Name)
                End If
            Next
            If m_TypeIdColl.Count = 0 OrElse Not m_TypeIdColl.Contains(TextBox1.Text) Then
            End If
            ' After sorting by name, row 0 is selected and a click is faked so that m_SelectTypeId
            ' and the property panel follow it. An empty-grid error here is swallowed by the
            ' Catch.
            TypeGrid.Sort(TypeGrid.Columns(1), ComponentModel.ListSortDirection.Ascending) '排序
            TypeGrid.CurrentCell = TypeGrid.Rows(0).Cells(1)
            TypeGrid_CellClick(Nothing, New DataGridViewCellEventArgs(1, 0))
        Catch ex As Exception
        End Try
        ' Runs after the Try, so the flag is turned back on even when filling failed.
        Me.m_bCellValueChangedMsg = True

    End Sub

    ''' <summary>
    ''' Rebuilds the property panel for m_SelectTypeId from the property definitions registered for
    ''' the type's component class, with the value read from the type.
    ''' </summary>
    Public Sub ReadOtherProperty()

        '先清空
        PropertyGrid.Rows.Clear()


        If m_SelectTypeId Is Nothing Then Exit Sub

        ' Off while rows are inserted, so that filling does not raise PropertyGridValueChange. The
        ' early exit above leaves it unchanged.
        Me.m_bCellValueChangedMsg_ = False


        Dim sel_type As Element = Me.doc.GetElement(m_SelectTypeId)
        Dim s_className As String = RevitDBOClass.GetProperValue(sel_type, Me.doc, "构件类型")
        '先把其他属性放在第一节显示
        Dim m As Integer = 0

        If RevitDBOClass.m_GJPropertyColl IsNot Nothing AndAlso RevitDBOClass.m_GJPropertyColl.ContainsKey(s_className) Then
            Dim coll As Collection = RevitDBOClass.m_GJPropertyColl.Item(s_className)
            If coll IsNot Nothing Then
                '遍历属性
                For Each propData As PropertyData In coll
                    ' Skips component type, attached wall material, plan position, floor position
                    ' and description; every other defined property gets a row in definition
                    ' order.
                    If Not (propData.propertyName <> "构件类型" _
                        AndAlso propData.propertyName <> "依附墙体材质" _
                        AndAlso propData.propertyName <> "平面位置" _
                         AndAlso propData.propertyName <> "楼层位置") OrElse propData.propertyName = "描述" Then Continue For
                    Dim sValue As String = RevitDBOClass.GetProperValue(sel_type, Me.doc, propData.propertyName)
                    If sValue Is Nothing Then
                        sValue = ""
                    End If
                    PropertyGrid.Rows.Insert(m)
                    PropertyGrid.Rows(m).Cells(0).Value = propData.propertyName
                    PropertyGrid.Rows(m).Cells(1).Value = sValue
                    m += 1

                Next
            End If

        End If


        Me.m_bCellValueChangedMsg_ = True


    End Sub

    ''' <summary>
    ''' Lists the concrete-wall types in ComboBox1 and the brick-wall types in ComboBox2, one entry
    ''' per name. It then restores each saved shared selection, or falls back to the first item when
    ''' nothing was saved.
    ''' </summary>
    Private Sub UpdateData()
        Me.m_TypeIdColl_tq.Clear()
        Me.m_TypeIdColl_zq.Clear()
        Me.ComboBox1.Items.Clear()
        Me.ComboBox2.Items.Clear()
        ComboBox1.Text = ""
        ComboBox1.Text = ""

        Dim lst_ As List(Of Element) = Nothing
        lst_ = GetZsType(Me.doc, tqbwClassid)
        If Not (lst_ Is Nothing OrElse lst_.Count = 0) Then
            For Each type As Element In lst_
                If m_TypeIdColl_tq.Contains(type.Name) Then Continue For
                Me.ComboBox1.Items.Add(type.Name)
                m_TypeIdColl_tq.Add(type.Id, type.Name)
            Next
        End If

        Dim lst_2 As List(Of Element) = Nothing
        lst_2 = GetZsType(Me.doc, zqbwClassid)
        If Not (lst_2 Is Nothing OrElse lst_2.Count = 0) Then
            For Each type As Element In lst_2
                If m_TypeIdColl_zq.Contains(type.Name) Then Continue For
                Me.ComboBox2.Items.Add(type.Name)
                m_TypeIdColl_zq.Add(type.Id, type.Name)
            Next
        End If


        '默认选中第一个
        If m_selectTQBM_ = "" Then
            If Me.ComboBox1.Items.Count = 0 Then
                m_selectTQBM_ = ""
                Me.ComboBox1.Text = ""
            Else
                Me.ComboBox1.Text = CStr(Me.ComboBox1.Items(0))
            End If
        Else '保持选中
            ' A saved name that no longer exists, for example after its type was deleted or
            ' renamed, is cleared instead of being shown.
            If m_TypeIdColl_tq.Count = 0 OrElse Not m_TypeIdColl_tq.Contains(m_selectTQBM_) Then
                m_selectTQBM_ = ""
                Me.ComboBox1.Text = ""
            Else
                Me.ComboBox1.Text = m_selectTQBM_
            End If
        End If

        If m_selectZQBM_ = "" Then
            If Me.ComboBox2.Items.Count = 0 Then
                m_selectZQBM_ = ""
                Me.ComboBox2.Text = ""
            Else
                Me.ComboBox2.Text = CStr(Me.ComboBox2.Items(0))
            End If
        Else
            If m_TypeIdColl_zq.Count = 0 OrElse Not m_TypeIdColl_zq.Contains(m_selectZQBM_) Then
                m_selectZQBM_ = ""
                Me.ComboBox2.Text = ""
            Else
                Me.ComboBox2.Text = m_selectZQBM_
            End If
        End If



    End Sub

    ''' <summary>
    ''' Manual placement uses the type selected in the grid. Its id is found by the name in column
    ''' 1, then the handler is asked to run CreateZS.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If

        m_TypeId = CType(m_TypeIdColl.Item(TypeGrid.SelectedRows(0).Cells(1).Value.ToString), ElementId)
        m_drawType = DrawType.Manual
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Level-based placement uses the two combo choices, one type per wall material. Either may be
    ''' Nothing when its class has no types.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        If Me.ComboBox1.Text = "" AndAlso ComboBox2.Text = "" Then
            MsgBox("请先选择保温类型！", vbOKOnly, "提示")
            Exit Sub
        End If

        m_selectLevels.Clear()
        If m_TypeIdColl_tq.Count = 0 Then
            m_TypeId_tqbw = Nothing
        Else
            m_TypeId_tqbw = CType(Me.m_TypeIdColl_tq.Item(ComboBox1.Text), ElementId)
        End If
        If m_TypeIdColl_zq.Count = 0 Then
            m_TypeId_zqbw = Nothing
        Else
            m_TypeId_zqbw = CType(Me.m_TypeIdColl_zq.Item(ComboBox2.Text), ElementId)
        End If

        m_drawType = DrawType.ForLevels
        Dim levels As List(Of Level) = New List(Of Level)
        levels = RevitFloorClass.GetFloorLevels(Me.doc)
        Dim frm2 As New SelectLevelForm()
        frm2.Init(levels, Me.doc)
        Dim result As DialogResult = frm2.ShowDialog()
        If result = DialogResult.OK Then

            ' Each checked item's text is cut at the floor character and the ordinal prefix is
            ' removed. For example, the text for floor 3 becomes "3", which matches a level whose
            ' floor-number property is "3". A level is added once for each checked item it
            ' matches.
            For Each level As Level In levels
                Dim levelNum As String = RevitDBOClass.GetPropertyValue(level, "楼层编号", Me.doc)
                For i As Integer = 0 To frm2.FloorList.CheckedItems.Count - 1
                    Dim numbers() As String = Split(frm2.FloorList.CheckedItems(i).ToString, "层")
                    Dim nu As String = numbers(0).Replace("第", "")
                    If nu = levelNum Then
                        m_selectLevels.Add(level)
                    Else
                        Continue For
                    End If

                Next
            Next

            ' Raised only on OK. Cancel clears the level list, and any other result leaves it as
            ' filled above.
            Me.m_Handler.funName = "CreateZS"
            m_ExEvent.Raise()

        ElseIf result = DialogResult.Cancel Then

            Me.m_selectLevels.Clear()
        End If


    End Sub

    ''' <summary>
    ''' Also called directly by UpdateTypeGrid with a null sender. The header row, index -1, is
    ''' ignored. Column 0 holds the id as text, which CType turns back into an integer for the
    ''' ElementId.
    ''' </summary>
    Private Sub TypeGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellClick
        If e.RowIndex = -1 Then Exit Sub
        m_SelectTypeId = New ElementId(CType(TypeGrid.Rows(e.RowIndex).Cells(0).Value, Integer))

        TypeGrid.Rows(e.RowIndex).Selected = True

        '显示其他属性
        If m_bShowProperty Then '显示其他属性
            ReadOtherProperty()
        End If
    End Sub

    Private Sub TypeGrid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellDoubleClick
    End Sub

    Private Sub TypeGrid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles TypeGrid.CellBeginEdit
        ' Kept so that a name emptied by the user can be put back in TypeGrid_CellValueChanged.
        m_oldValue = TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
    End Sub

    Private Sub TypeGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellEndEdit

    End Sub

    ''' <summary>
    ''' Edits in the name column must not be empty. Writing the old value back fires this handler
    ''' again with a non-empty name, which then goes on to the handler.
    ''' </summary>
    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        If Not Me.m_bCellValueChangedMsg Then Exit Sub

        If e.ColumnIndex = 1 AndAlso (TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing OrElse
                                      TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString = "") Then
            MsgBox("名称不能为空", vbOKOnly, "提示")
            TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.m_oldValue
            Exit Sub
        End If

        m_Handler.funName = "TypeGridValueChange"
        m_Handler.changeCell = e
        m_ExEvent.Raise()

    End Sub

    ''' <summary>
    ''' Adding needs no selection; copying needs one and tells the user, while deleting without one
    ''' does nothing.
    ''' </summary>
    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        Me.m_Handler.funName = "AddType"
        Me.m_ExEvent.Raise()
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        If TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请选择一个构件类型", vbOKOnly, "提示")
            Exit Sub
        End If
        m_Handler.funName = "CopyType"

        m_ExEvent.Raise()
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        If TypeGrid.SelectedRows.Count = 0 Then Exit Sub
        Me.m_Handler.funName = "DeleteType"
        Me.m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Chooses the class by the tab's caption. Any other caption keeps the previous class and still
    ''' refreshes the grid.
    ''' </summary>
    Private Sub TabControl_Selected(sender As Object, e As TabControlEventArgs) Handles TabControl.Selected
        '选项卡切换
        If Me.TabControl.SelectedTab.Text = "砼墙保温" Then
            m_className = "砼墙保温"
            m_classId = tqbwClassid
        ElseIf Me.TabControl.SelectedTab.Text = "砖墙保温" Then
            m_className = "砖墙保温"
            m_classId = zqbwClassid
        End If

        UpdateTypeGrid(m_classId)

    End Sub

    ''' <summary>
    ''' These handlers ignore Checked and fire on both checking and unchecking, so m_bIn takes the
    ''' value of whichever ran last. True means inner insulation.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        m_bIn = True
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        m_bIn = False
    End Sub

    ''' <summary>
    ''' Saves the choice in the shared field so that UpdateData can restore it after a refresh or in
    ''' a later form.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        m_selectTQBM_ = ComboBox1.Text
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        m_selectZQBM_ = ComboBox2.Text
    End Sub


    ''' <summary>
    ''' Toggles the property panel by resizing the form and collapsing or expanding the splitter's
    ''' second panel. Properties are read only when the panel is being opened.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        '显示属性
        If Me.m_bShowProperty Then
            Me.Size = New Size(470, 300)
            Me.SplitProperty.Panel2Collapsed = True
        Else
            Me.Size = New Size(470, 522)
            Me.SplitProperty.Panel2Collapsed = False
            Me.SplitProperty.SplitterDistance = 268
        End If

        Me.m_bShowProperty = Not Me.m_bShowProperty

        If Me.m_bShowProperty Then '显示其他属性
            ReadOtherProperty()
        End If

    End Sub


    '在指定的单元格上显示combobox
    Private Sub ShowComboBox(RowIndex As Integer, ColumnIndex As Integer, Optional GridIndex As Integer = 1)
        If GridIndex = 1 Then
            TypeGrid.Controls.Add(Me.ComboBoxCol)
            Me.ComboBoxCol.Left = Me.TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
            Me.ComboBoxCol.Top = Me.TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
            Me.ComboBoxCol.Width = Me.TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
            Me.ComboBoxCol.Height = Me.TypeGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height
            Me.ComboBoxCol.Text = TypeGrid.Rows(RowIndex).Cells(ColumnIndex).Value
            Me.ComboBoxCol.Visible = True
            Me.ComboBoxCol.Focus()
        ElseIf GridIndex = 2 Then
            PropertyGrid.Controls.Add(Me.ComboBoxCol)
            Me.ComboBoxCol.Left = Me.PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Left
            Me.ComboBoxCol.Top = Me.PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Top
            Me.ComboBoxCol.Width = Me.PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Width
            Me.ComboBoxCol.Height = Me.PropertyGrid.GetCellDisplayRectangle(ColumnIndex, RowIndex, False).Height
            Me.ComboBoxCol.Text = PropertyGrid.Rows(RowIndex).Cells(ColumnIndex).Value
            Me.ComboBoxCol.Visible = True
            Me.ComboBoxCol.Focus()

        End If

    End Sub

    '退出combobox 改变grid内容
    Private Sub ExitComboBox(RowIndex As Integer, ColumnIndex As Integer, GridIndex As Integer)
        If GridIndex = 1 Then
            TypeGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        ElseIf GridIndex = 2 Then
            PropertyGrid.Rows(RowIndex).Cells(ColumnIndex).Value = ComboBoxCol.Text
        End If
    End Sub

    '打开UI时，切换墙类型 改造其他属性
    Private Sub PropertyGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles PropertyGrid.CellValueChanged
        If Not m_bCellValueChangedMsg_ Then Exit Sub

        If m_SelectTypeId Is Nothing Then
            Exit Sub

        End If
        If PropertyGridValueChange(e) Then
            Me.m_Handler.PropertyChangeCell = e
            Me.m_Handler.funName = "PropertyGridValueChange"
            Me.m_ExEvent.Raise()
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the new cell value should be sent to the handler. On rejection it shows a
    ''' message and writes oldValue back; that write fires CellValueChanged again, where the
    ''' equal-to-old check returns False and stops the loop.
    ''' </summary>
    Public Function PropertyGridValueChange(e As DataGridViewCellEventArgs) As Boolean
        Dim sel_type As Element = Me.doc.GetElement(m_SelectTypeId)
        Dim propertyName As String = PropertyGrid.Rows(e.RowIndex).Cells(0).Value
        Dim sValue As String = PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        ' Has the side effect of replacing m_className with the selected type's component class.
        Me.m_className = RevitDBOClass.GetPropertyValue(sel_type, "构件类型", Me.doc)
        Dim coll As Collection = RevitDBOClass.m_GJPropertyColl.Item(Me.m_className)
        Dim proData As PropertyData = CType(coll.Item(propertyName), PropertyData)
        Dim valueListStr() As String = proData.valueList
        ' Insulation material is always accepted, even when unchanged, so choosing the same
        ' material still reaches the handler.
        If propertyName = "保温层材料" Then
            Return True
        End If
        If sValue = Me.oldValue Then
            Return False
        End If
        Select Case m_classId
            Case tqbwClassid, zqbwClassid
                ' Heights are checked against the other height stored on the type. For example, a
                ' top of 3000 with a bottom of 3000 is rejected because it is not strictly higher.
                ' Text that is not a number passes only when it is in the property's value list.
                If propertyName = "顶高度" Then
                    If sValue <> "" AndAlso IsNumeric(sValue) Then
                        Dim bdValue As String = RevitDBOClass.GetPropertyValue(sel_type, "底高度", Me.doc)
                        If IsNumeric(bdValue) AndAlso CDbl(sValue) <= CDbl(bdValue) Then
                            MsgBox("顶高度要高于底高度！", vbOKOnly, "提示")
                            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldValue
                            Return False '退出
                        End If
                    ElseIf valueListStr IsNot Nothing AndAlso valueListStr.Contains(sValue) Then
                    Else
                        MsgBox("请输入数字！", vbOKOnly, "提示")
                        PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldValue
                        Return False
                    End If
                ElseIf propertyName = "底高度" Then
                    If sValue <> "" AndAlso IsNumeric(sValue) Then
                        Dim dgdValue As String = RevitDBOClass.GetPropertyValue(sel_type, "顶高度", Me.doc)
                        If IsNumeric(dgdValue) AndAlso CDbl(sValue) >= CDbl(dgdValue) Then
                            MsgBox("顶高度要高于底高度！", vbOKOnly, "提示")
                            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldValue
                            Return False '退出
                        End If
                    ElseIf valueListStr IsNot Nothing AndAlso valueListStr.Contains(sValue) Then
                    Else
                        MsgBox("请输入数字！", vbOKOnly, "提示")
                        PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldValue
                        Return False
                    End If

                ElseIf propertyName = "厚度" Then
                    ' Any number of zero or more is accepted, decimals included; text that is not
                    ' a number is rejected.
                    If sValue <> "" AndAlso IsNumeric(sValue) Then
                        If CDbl(sValue) > 0.0 OrElse CDbl(sValue) = 0.0 Then
                        Else
                            MsgBox("请输入正整数！", vbOKOnly, "提示")
                            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldValue
                        End If
                    Else
                        MsgBox("请输入数字！", vbOKOnly, "提示")
                        PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldValue
                        Return False
                    End If
                ElseIf propertyName = "做法描述" OrElse propertyName = "备注" OrElse propertyName = "显示类型" Then
                Else
                    ' Yes/no properties must match their value list exactly.
                    If propertyName.Contains("是否") Then
                        If valueListStr IsNot Nothing AndAlso valueListStr.Contains(sValue) Then
                        Else
                            MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldValue
                            Return False
                        End If

                    ElseIf propertyName = "防水材料层" Then
                        If sValue = "" Then
                        ElseIf valueListStr IsNot Nothing AndAlso valueListStr.Contains(sValue) Then
                        Else
                            MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldValue
                            Return False
                        End If
                    Else
                        ' Any other property accepts a value-list entry or any number.
                        If valueListStr IsNot Nothing AndAlso valueListStr.Contains(sValue) Then
                        ElseIf sValue <> "" AndAlso IsNumeric(sValue) Then
                        Else
                            MsgBox("输入格式有误，请重新输入", MsgBoxStyle.Information, "提示")
                            PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Me.oldValue
                            Return False
                        End If
                    End If
                End If
        End Select

        Return True
    End Function

    '切换墙类型 改变combobox
    Private Sub PropertyGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles PropertyGrid.CellClick
        If e.RowIndex <> -1 AndAlso e.ColumnIndex = 1 Then
            If m_SelectTypeId Is Nothing Then Exit Sub
            Dim sel_type As Element = Me.doc.GetElement(m_SelectTypeId)
            Dim className As String = RevitDBOClass.GetProperValue(sel_type, Me.doc, "构件类型")
            Dim proName As String = PropertyGrid.Rows(e.RowIndex).Cells(0).Value
            oldValue = PropertyGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            Dim coll As Collection = RevitDBOClass.m_GJPropertyColl.Item(className)
            Dim proData As PropertyData = CType(coll.Item(proName), PropertyData)
            Me.m_Cell = e
            m_GridIndex = 2

            ComboBoxCol.Items.Clear()
            If proData.valueList IsNot Nothing AndAlso proData.valueList.Count <> 0 Then
                For Each pStr As String In proData.valueList
                    ComboBoxCol.Items.Add(pStr)
                Next
            End If

            ' These two yes/no properties cannot be typed into. ComboBoxCol_Leave resets the style
            ' for the next cell.
            If proName = "是否为轮廓编辑" OrElse proName = "是否为拆分装饰" Then
                ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDownList
            End If
            ShowComboBox(e.RowIndex, e.ColumnIndex, 2)
        End If

    End Sub

    ''' <summary>
    ''' Only hides the overlay. The chosen text is written to the cell by the Leave handler.
    ''' </summary>
    Private Sub ComboBoxCol_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCol.SelectedIndexChanged
        If Me.m_Cell IsNot Nothing Then
            '处理改变
            Me.ComboBoxCol.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Clearing m_Cell makes sure the text is written back only once for each opening of the combo.
    ''' </summary>
    Private Sub ComboBoxCol_Leave(sender As Object, e As EventArgs) Handles ComboBoxCol.Leave
        If m_Cell IsNot Nothing Then
            ExitComboBox(Me.m_Cell.RowIndex, Me.m_Cell.ColumnIndex, Me.m_GridIndex)
            Me.m_Cell = Nothing
        End If

        ComboBoxCol.DropDownStyle = ComboBoxStyle.DropDown
        ComboBoxCol.Visible = False
    End Sub

    Private Sub ComboBoxCol_MouseLeave(sender As Object, e As EventArgs) Handles ComboBoxCol.MouseLeave
    End Sub

    ''' <summary>
    ''' Re-reads properties when the panel becomes visible, so it shows the current selection.
    ''' </summary>
    Private Sub SplitProperty_VisibleChanged(sender As Object, e As EventArgs) Handles SplitProperty.VisibleChanged
        If Me.m_bShowProperty Then '显示其他属性
            ReadOtherProperty()
        End If

    End Sub


    ''' <summary>
    ''' Draws a light one-pixel border. The minus one keeps the right and bottom edges inside the
    ''' control, because DrawRectangle covers width plus one pixels.
    ''' </summary>
    Private Sub TypeGrid_Paint(sender As Object, e As PaintEventArgs) Handles TypeGrid.Paint
        Dim pen As New Pen(Drawing.Color.FromArgb(206, 206, 206))
        e.Graphics.DrawRectangle(pen,
                 New System.Drawing.Rectangle(0, 0, TypeGrid.Width - 1, TypeGrid.Height - 1))
    End Sub

    Private Sub PropertyGrid_Paint(sender As Object, e As PaintEventArgs) Handles PropertyGrid.Paint
        Dim pen As New Pen(Drawing.Color.FromArgb(206, 206, 206))
        e.Graphics.DrawRectangle(pen,
                     New System.Drawing.Rectangle(0, 0, PropertyGrid.Width - 1, PropertyGrid.Height - 1))
    End Sub

    ''' <summary>
    ''' Keeps m_SelectTypeId in step when the selection moves without a click, for example by
    ''' keyboard or sort. Rows without an id are ignored.
    ''' </summary>
    Private Sub TypeGrid_SelectionChanged(sender As Object, e As EventArgs) Handles TypeGrid.SelectionChanged

        If TypeGrid.SelectedRows.Count = 0 Then Exit Sub
        If TypeGrid.SelectedRows(0).Index = -1 Then Exit Sub
        If TypeGrid.SelectedRows(0).Cells(0).Value Is Nothing Then Exit Sub
        m_SelectTypeId = New ElementId(CType(TypeGrid.SelectedRows(0).Cells(0).Value, Integer))


        '显示其他属性
        If m_bShowProperty Then '显示其他属性
            ReadOtherProperty()
        End If

    End Sub


    Private Sub BaoWenForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Drops the form reference held by that module's handler once this form is closed.
        FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub
End Class
