Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

''' <summary>
''' The window of the two floor commands (ElemShowHide: cast-in-place slabs, AutoBaseFloorClass: raft
''' foundations), written from its callers (Command.vb, AutoFloorEx, FloorDataForm): the list of the class's
''' types (id, name, description, offset), the selected type's properties, and the placement buttons. Every
''' change goes through AutoFloorEx, raised as an external event with FuncStr naming the work.
''' </summary>
Public Class AutoFloorForm
    Inherits System.Windows.Forms.Form

    Public m_classId As Integer = 0
    Public m_TypeIdColl As New Collection
    Public m_SelectTypeId As ElementId
    Public m_TypeId As ElementId
    Public m_Type As ElementType
    Public m_ClassNames() As String = New String() {"墙族", "梁族"}
    Public m_selectLevels As New List(Of Level)
    ''' <summary>外扩距离(mm)</summary>
    Public m_ExLen As Integer = 0
    Public m_Handler As AutoFloorEx
    Public m_ExEvent As ExternalEvent
    Private doc As Document
    Private m_bCellValueChangedMsg As Boolean = False

    Public WithEvents TypeGrid As New DataGridView
    Public WithEvents PropertyGrid As New DataGridView
    Public WithEvents TextBox1 As New TextBox
    Public WithEvents TextBox2 As New TextBox
    Public WithEvents ComboBox1 As New ComboBox
    Public ComboBox2 As New ComboBox
    Public ComboBox3 As New ComboBox
    Private WithEvents BtnAdd As New Button
    Private WithEvents BtnCopy As New Button
    Private WithEvents BtnDelete As New Button
    Private WithEvents BtnPick As New Button
    Private WithEvents BtnSelElems As New Button
    Private WithEvents BtnLevels As New Button
    Private WithEvents BtnCad As New Button

    Public Sub New()
        Me.Name = "AutoFloorForm"
        Me.Text = "布置板"
        Me.Size = New Size(560, 460)
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        TypeGrid.SetBounds(8, 8, 528, 170)
        TypeGrid.AllowUserToAddRows = False
        TypeGrid.RowHeadersVisible = False
        TypeGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        TypeGrid.MultiSelect = False
        TypeGrid.Columns.Add("Id", "Id")
        TypeGrid.Columns.Add("TypeName", "名称")
        TypeGrid.Columns.Add("Describe", "描述")
        TypeGrid.Columns.Add("Offset", "偏移(mm)")
        TypeGrid.Columns(0).Visible = False
        TypeGrid.Columns(1).ReadOnly = True
        PropertyGrid.SetBounds(8, 214, 528, 90)
        PropertyGrid.AllowUserToAddRows = False
        PropertyGrid.RowHeadersVisible = False
        PropertyGrid.Columns.Add("PName", "属性")
        PropertyGrid.Columns.Add("PValue", "值")
        PropertyGrid.Columns(0).ReadOnly = True
        TextBox1.SetBounds(8, 186, 200, 22)
        BtnAdd.SetBounds(216, 185, 70, 24) : BtnAdd.Text = "新建"
        BtnCopy.SetBounds(292, 185, 70, 24) : BtnCopy.Text = "复制"
        BtnDelete.SetBounds(368, 185, 70, 24) : BtnDelete.Text = "删除"
        ComboBox1.SetBounds(8, 312, 170, 22)
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.Items.AddRange(New Object() {"按墙和梁围合", "按梁围合"})
        ComboBox2.SetBounds(186, 312, 180, 22)
        ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox2.Items.AddRange(New Object() {"中心线", "外圈按外边线其余按中心线", "内边线"})
        ComboBox3.SetBounds(374, 312, 162, 22)
        ComboBox3.Items.Add("随最底层底部标高")
        TextBox2.SetBounds(8, 342, 80, 22) : TextBox2.Text = "0"
        BtnPick.SetBounds(8, 378, 120, 28) : BtnPick.Text = "点选布置"
        BtnSelElems.SetBounds(140, 378, 120, 28) : BtnSelElems.Text = "选墙梁布置"
        BtnLevels.SetBounds(272, 378, 120, 28) : BtnLevels.Text = "按楼层布置"
        BtnCad.SetBounds(404, 378, 120, 28) : BtnCad.Text = "识别CAD"
        Me.Controls.AddRange(New Control() {TypeGrid, PropertyGrid, TextBox1, TextBox2, ComboBox1, ComboBox2, ComboBox3,
                             BtnAdd, BtnCopy, BtnDelete, BtnPick, BtnSelElems, BtnLevels, BtnCad})
    End Sub

    ''' <summary>
    ''' Sets the form up for one class of floor (Decorate.floorClassid or Decorate.baseFloorClassid) and lists its
    ''' types. The raft foundation is placed only by picking walls, with its bottom level and outward extension.
    ''' </summary>
    Public Sub Init(ByVal doc As Document, ByVal classId As Integer)
        Me.doc = doc
        m_classId = classId
        m_Handler = New AutoFloorEx
        m_Handler.aff = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)
        ComboBox1.SelectedIndex = 0
        ComboBox2.SelectedIndex = 0
        ComboBox3.SelectedIndex = 0
        Dim isBase As Boolean = (classId = Decorate.baseFloorClassid)
        If isBase Then Me.Text = "布置筏板基础"
        ComboBox3.Visible = isBase
        TextBox2.Visible = isBase
        BtnPick.Visible = Not isBase
        BtnLevels.Visible = Not isBase
        BtnCad.Visible = Not isBase
        UpdateTypeGrid(classId)
        If m_SelectTypeId Is Nothing AndAlso TypeGrid.Rows.Count > 0 Then
            m_SelectTypeId = New ElementId(CInt(TypeGrid.Rows(0).Cells(0).Value))
            TypeGrid.Rows(0).Selected = True
        End If
        ReadSomeProperty()
        ReadOtherProperty()
    End Sub

    ''' <summary>
    ''' Lists the class's types by name, keyed by name in m_TypeIdColl, and selects the row of m_SelectTypeId.
    ''' </summary>
    Public Sub UpdateTypeGrid(ByVal classId As Integer)
        m_bCellValueChangedMsg = False
        TypeGrid.Rows.Clear()
        m_TypeIdColl.Clear()
        Dim types As List(Of Element) = Decorate.GetZsType(doc, classId)
        For Each tp As Element In types
            If m_TypeIdColl.Contains(tp.Name) Then
                MsgBox("构件类型名称重复(" & tp.Name & ")！", MsgBoxStyle.OkOnly, "提示：")
                Continue For
            End If
            TypeGrid.Rows.Add(tp.Id.ToString, tp.Name, RevitDBOClass.GetPropertyValue(tp, "描述", doc),
                              RevitDBOClass.GetPropertyValue(tp, "偏移", doc))
            m_TypeIdColl.Add(tp.Id, tp.Name)
        Next
        TypeGrid.ClearSelection()
        If m_SelectTypeId IsNot Nothing Then
            For i As Integer = 0 To TypeGrid.Rows.Count - 1
                If m_SelectTypeId.IntegerValue = CInt(TypeGrid.Rows(i).Cells(0).Value) Then
                    TypeGrid.Rows(i).Selected = True
                End If
            Next
        End If
        m_bCellValueChangedMsg = True
    End Sub

    ''' <summary>
    ''' The selected type becomes the type to place, and its name goes to the name box.
    ''' </summary>
    Public Sub ReadSomeProperty()
        If m_SelectTypeId Is Nothing Then Return
        m_TypeId = m_SelectTypeId
        m_Type = TryCast(doc.GetElement(m_SelectTypeId), ElementType)
        If m_Type IsNot Nothing Then TextBox1.Text = m_Type.Name
    End Sub

    ''' <summary>
    ''' The thickness and offset of the selected type, the rows that AutoFloorEx.UpdateDownGrid writes back.
    ''' </summary>
    Public Sub ReadOtherProperty()
        m_bCellValueChangedMsg = False
        PropertyGrid.Rows.Clear()
        If m_SelectTypeId IsNot Nothing Then
            Dim ele As Element = doc.GetElement(m_SelectTypeId)
            If ele IsNot Nothing Then
                Dim thickName As String = If(m_classId = Decorate.baseFloorClassid, "厚度(mm)", "板厚(mm)")
                PropertyGrid.Rows.Add(thickName, RevitDBOClass.GetPropertyValue(ele, "厚度", doc))
                PropertyGrid.Rows.Add("偏移(mm)", RevitDBOClass.GetPropertyValue(ele, "偏移", doc))
            End If
        End If
        m_bCellValueChangedMsg = True
    End Sub

    Private Sub RaiseFunc(ByVal funcStr As String, Optional ByVal elem As Element = Nothing, Optional ByVal pname As String = "", Optional ByVal value As String = "")
        m_Handler.FuncStr = funcStr
        m_Handler.SelElem = elem
        m_Handler.Pname = pname
        m_Handler.newValue = value
        m_ExEvent.Raise()
    End Sub

    Private Function SelectedType() As Element
        If m_SelectTypeId Is Nothing Then Return Nothing
        Return doc.GetElement(m_SelectTypeId)
    End Function

    Private Sub TypeGrid_SelectionChanged(sender As Object, e As EventArgs) Handles TypeGrid.SelectionChanged
        If Not m_bCellValueChangedMsg OrElse TypeGrid.SelectedRows.Count = 0 Then Return
        m_SelectTypeId = New ElementId(CInt(TypeGrid.SelectedRows(0).Cells(0).Value))
        ReadSomeProperty()
        ReadOtherProperty()
    End Sub

    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        If Not m_bCellValueChangedMsg OrElse e.RowIndex < 0 Then Return
        Dim tp As Element = doc.GetElement(New ElementId(CInt(TypeGrid.Rows(e.RowIndex).Cells(0).Value)))
        Dim pname As String = If(e.ColumnIndex = 2, "描述", "偏移")
        RaiseFunc("typeGridValueChange", tp, pname, CStr(TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value))
    End Sub

    Private Sub PropertyGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles PropertyGrid.CellValueChanged
        If Not m_bCellValueChangedMsg OrElse e.RowIndex < 0 OrElse e.ColumnIndex <> 1 Then Return
        RaiseFunc("UpdateDownGrid", SelectedType(), CStr(PropertyGrid.Rows(e.RowIndex).Cells(0).Value),
                  CStr(PropertyGrid.Rows(e.RowIndex).Cells(1).Value))
    End Sub

    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        Dim tp As Element = SelectedType()
        If tp Is Nothing OrElse TextBox1.Text = "" OrElse TextBox1.Text = tp.Name Then Return
        RaiseFunc("NameChange", tp, "", TextBox1.Text)
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.SelectedIndex = 1 Then
            m_ClassNames = New String() {"梁族"}
        Else
            m_ClassNames = New String() {"墙族", "梁族"}
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        Integer.TryParse(TextBox2.Text, m_ExLen)
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        RaiseFunc("Add")
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        If SelectedType() Is Nothing Then
            MsgBox("请先选择类型！", vbOKOnly, "提示")
            Return
        End If
        RaiseFunc("Copy", SelectedType())
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        If SelectedType() Is Nothing OrElse TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请先选择类型！", vbOKOnly, "提示")
            Return
        End If
        RaiseFunc("Delete", SelectedType())
    End Sub

    ''' <summary>
    ''' Every placement needs a selected type row; AutoFloorEx reads the offset from its column 3.
    ''' </summary>
    Private Sub Place(ByVal drawType As DrawType)
        If TypeGrid.SelectedRows.Count = 0 OrElse m_Type Is Nothing Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return
        End If
        Decorate.m_drawType = drawType
        If m_classId = Decorate.baseFloorClassid Then
            RaiseFunc("CreateBaseFloor")
        Else
            RaiseFunc("CreateFloor")
        End If
    End Sub

    Private Sub BtnPick_Click(sender As Object, e As EventArgs) Handles BtnPick.Click
        Place(DrawType.PickPoint_AutoFloor)
    End Sub

    Private Sub BtnSelElems_Click(sender As Object, e As EventArgs) Handles BtnSelElems.Click
        Place(DrawType.SelElems_AutoFloor)
    End Sub

    ''' <summary>
    ''' The levels to place on are chosen in SelectLevelForm; Cancel places nothing.
    ''' </summary>
    Private Sub BtnLevels_Click(sender As Object, e As EventArgs) Handles BtnLevels.Click
        Dim sf As New SelectLevelForm
        sf.Init(RevitFloorClass.GetFloorLevels(doc), doc)
        m_selectLevels.Clear()
        If sf.ShowDialog() <> DialogResult.OK Then Return
        m_selectLevels.AddRange(sf.m_CheckLevels)
        Place(DrawType.ForLevels)
    End Sub

    Private Sub BtnCad_Click(sender As Object, e As EventArgs) Handles BtnCad.Click
        Decorate.m_drawType = DrawType.CadAuto
        RaiseFunc("CreateFloor")
    End Sub

    ''' <summary>
    ''' The commands open this window only while no form is registered in PubModule.m_Handler: closing it frees them.
    ''' </summary>
    Private Sub AutoFloorForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If FuncIxreVik.PubModule.m_Handler.m_Form Is Me Then FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub
End Class
