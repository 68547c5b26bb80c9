' Provides a Revit dialog that lists the building element types for one of three waterproofing
' kinds and starts their creation, copying, deletion, editing and placement. Init must run first:
' it sets the document, builds the FsEx handler with a back reference to this form, binds it to an
' ExternalEvent and fills the grid. Each button then writes an operation name into the handler's
' funName and raises the event, so the handler runs later when Revit can accept model changes.
' Placement buttons also store the chosen type id and draw mode in shared BaseDraw fields before
' raising.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik

Public Class BaseFSForm
    ''' <summary>
    ''' Set only by Init; grid loading and the active view checks read it.
    ''' </summary>
    Private doc As Document = Nothing
    Private m_uiapp As UIApplication

    Public m_classId As Integer = 0 '构件类型classId
    Public m_className As String '构件类型名
    ''' <summary>
    ''' Keys are type names and values are ElementIds, so the placement buttons turn the selected
    ''' row's name into an id; UpdateTypeGrid skips duplicate names to keep keys unique.
    ''' </summary>
    Public m_TypeIdColl As Collection '构件类型Id集合

    ''' <summary>
    ''' Filled in CellBeginEdit and kept for the handler, which runs after CellEndEdit raises the
    ''' event.
    ''' </summary>
    Public m_oldValue As String = ""    '用于和修改后的值比较

    ''' <summary>
    ''' Holds the integer id from column 0 of the clicked row; 0 means none, which skips reselection
    ''' after a grid refresh.
    ''' </summary>
    Public m_SelectTypeId As Integer = 0 '选中的类型Id

    Public m_Handler As FsEx '绘图程序集类的实例
    Public m_ExEvent As ExternalEvent '外部程序事件

    Public Shared m_oldForm As BaseFSForm = Nothing
    Private Shared m_selectCBFS As String = ""
    Private Shared m_selectDBFS As String = ""
    Private Shared m_selectSKFS As String = ""

    ''' <summary>
    ''' Must be called before the form is shown, because every handler below uses m_Handler,
    ''' m_ExEvent and doc.
    ''' </summary>
    Public Sub Init(ByVal doc As Document, ByVal uiapp As UIApplication, ByVal classId As Integer)
        m_Handler = New FsEx
        ' The handler gets this form so that, when it runs later, it can read the grid and
        ' selection.
        m_Handler.FsForm = Me

        ' 将处理对象与事件绑定起来
        m_ExEvent = ExternalEvent.Create(m_Handler)

        m_uiapp = uiapp

        Me.doc = doc
        m_TypeIdColl = New Collection
        m_classId = classId

        ' A classId matching no case leaves the captions and m_className unset; Button4 stays
        ' visible only for the skfs class.
        Select Case classId
            Case BaseDraw.cbfsClassid
                Me.Text = "布置侧壁防水"
                Me.GroupBox1.Text = "侧壁防水 布置"
                m_className = "侧壁防水"
                Button4.Visible = False
            Case BaseDraw.dbfsClassid
                Me.Text = "布置底板防水"
                Me.GroupBox1.Text = "底板防水 布置"
                m_className = "底板防水"
                Button4.Visible = False
            Case BaseDraw.skfsClassid
                Me.Text = "布置上口防水"
                Me.GroupBox1.Text = "上口防水 布置"
                m_className = "上口防水"
        End Select

        UpdateTypeGrid(classId)
        ' UpdateTypeGrid has already sorted by name, so row 0 is the first name alphabetically;
        ' its cell holds the id as a string and is converted on assignment.
        If Me.TypeGrid.RowCount <> 0 Then
            m_SelectTypeId = TypeGrid.Rows(0).Cells(0).Value
        End If
    End Sub

    '更新类型列表
    Public Sub UpdateTypeGrid(ByVal classId As Integer)
        ' The grid and the collection are cleared together so that every row has a matching key.
        Me.TypeGrid.Rows.Clear()
        m_TypeIdColl.Clear()

        Dim typelist As List(Of Element) = Nothing

        typelist = BaseDraw.GetBaseFsType(doc, classId)

        ' A null or empty list leaves both the grid and the collection empty.
        If typelist Is Nothing Then Exit Sub
        If typelist.Count = 0 Then Exit Sub

        For i As Integer = 0 To typelist.Count - 1
            ' If two types are both named "A", the first gets a row and the second only shows a
            ' message, so the grid shows one row.
            If m_TypeIdColl.Contains(typelist(i).Name) Then
                MsgBox("构件类型名称重复(" & typelist(i).Name & ")！", MsgBoxStyle.OkOnly, "提示：")
            Else
                Dim rowIndex As Integer = Me.TypeGrid.Rows.Add()
                Me.TypeGrid.Rows(rowIndex).Cells(0).Value = typelist(i).Id.ToString
                Me.TypeGrid.Rows(rowIndex).Cells(1).Value = typelist(i).Name
                Me.TypeGrid.Rows(rowIndex).Cells(2).Value = RevitDBOClass.GetPropertyValue(typelist(i), "做法描述", doc)

                ' Collection.Add takes the item first and the key second, so the name becomes the
                ' lookup key.
                m_TypeIdColl.Add(typelist(i).Id, typelist(i).Name)
            End If
        Next

        '排序
        Me.TypeGrid.Sort(TypeGrid.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        ' Sorting changes row order, so the loop finds the previous selection by comparing column
        ' 0 with m_SelectTypeId rather than by row index.
        If m_SelectTypeId <> 0 AndAlso TypeGrid.Rows.Count <> 0 Then


            For i As Integer = 0 To TypeGrid.Rows.Count - 1
                If m_SelectTypeId = CInt(TypeGrid.Rows(i).Cells(0).Value) Then TypeGrid.Rows(i).Selected = True
            Next
        End If


    End Sub

    '新建类型
    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click

        ' Adding needs no selected row, unlike copy and delete.
        m_Handler.funName = "AddType"
        m_ExEvent.Raise()
    End Sub

    '复制
    Private Sub BtnCopy_Click(sender As System.Object, e As System.EventArgs) Handles BtnCopy.Click
        If Me.TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请选择一个构件类型", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        Else
            m_Handler.funName = "CopyType"
            m_ExEvent.Raise()
        End If

    End Sub

    '删除
    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        ' With no selection, delete returns without a message.
        If Me.TypeGrid.SelectedRows.Count = 0 Then Exit Sub
        m_Handler.funName = "DeleteType"
        m_ExEvent.Raise()


    End Sub

    '手动布置
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Me.TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请先选择类型再布置！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If

        ' If the active view is not a plan view, the user picks a floor and cancelling stops
        ' placement; in a plan view, its type must report the FloorPlan family, so a ceiling plan,
        ' for example, stops here with a message.
        Dim viewPlan As ViewPlan = TryCast(doc.ActiveView, ViewPlan)

        If viewPlan Is Nothing Then
            '选择楼层
            Dim selectFloorForm = New SelectFloorForm()
            selectFloorForm.init(m_uiapp)
            selectFloorForm.ShowDialog()
            If selectFloorForm.DialogResult <> System.Windows.Forms.DialogResult.OK Then Return

        Else

            Dim vft As ViewFamilyType = TryCast(doc.GetElement(viewPlan.GetTypeId()), ViewFamilyType)
            If vft.ViewFamily.ToString <> "FloorPlan" Then
                MsgBox("请在对应的楼层平面中进行绘制。", MsgBoxStyle.OkOnly, "提示：")
                Return
            End If
        End If


        ' Stored in a shared field before Raise because the handler reads it later, not during
        ' this call.
        BaseDraw.m_TypeId = CType(m_TypeIdColl(Me.TypeGrid.SelectedRows(0).Cells(1).Value.ToString), ElementId)

        BaseDraw.m_drawType = DrawType.Manual

        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()

    End Sub

    '选基础布置
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If Me.TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请先选择类型再布置！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If

       
        ' Unlike manual placement, this mode does not check the active view.
        BaseDraw.m_TypeId = CType(m_TypeIdColl(Me.TypeGrid.SelectedRows(0).Cells(1).Value.ToString), ElementId)

        BaseDraw.m_drawType = DrawType.PickFbBase

        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()

    End Sub

    '自动布置
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If Me.TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请先选择类型再布置！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
       
        BaseDraw.m_TypeId = CType(m_TypeIdColl(Me.TypeGrid.SelectedRows(0).Cells(1).Value.ToString), ElementId)

        BaseDraw.m_drawType = DrawType.Auto

        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()

    End Sub


    '鼠标单击选中一行
    Private Sub TypeGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TypeGrid.CellClick
        ' A click on the column header gives row index -1 and is ignored.
        If e.RowIndex = -1 Then Exit Sub
        m_SelectTypeId = TypeGrid.Rows(e.RowIndex).Cells(0).Value

        TypeGrid.Rows(e.RowIndex).Selected = True
    End Sub

    Private Sub TypeGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TypeGrid.CellDoubleClick
    End Sub

    '开始编辑时，记录原来的值，编辑完成后再比较
    Private Sub TypeGrid_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles TypeGrid.CellBeginEdit
        ' The cell value may be Nothing, in which case the string stays Nothing.
        m_oldValue = TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
    End Sub

    Private Sub TypeGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles TypeGrid.CellEndEdit
        m_Handler.funName = "TypeGridValueChange"
        ' The handler gets the event arguments so it can find the edited row and column itself.
        m_Handler.changeCell = e
        m_ExEvent.Raise()
    End Sub

    Private Sub TypeGrid_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TypeGrid.Paint
        Using pen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.FromArgb(206, 206, 206))          '网格线的颜色
            ' One pixel is taken off the width and height so that the right and bottom edges fall
            ' inside the control.
            e.Graphics.DrawRectangle(pen, New System.Drawing.Rectangle(0, 0, TypeGrid.Width - 1, TypeGrid.Height - 1))           '围绕datagridview画个矩形
        End Using
    End Sub
    Private Sub BaseFSForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing the shared reference after close keeps it from pointing to a disposed form.
        m_oldForm = Nothing
    End Sub

    '点选布置
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If Me.TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请先选择类型再布置！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If

        Dim viewPlan As ViewPlan = TryCast(doc.ActiveView, ViewPlan)

        If viewPlan Is Nothing Then
            '选择楼层
            Dim selectFloorForm = New SelectFloorForm()
            selectFloorForm.init(m_uiapp)
            selectFloorForm.ShowDialog()
            If selectFloorForm.DialogResult <> System.Windows.Forms.DialogResult.OK Then Return

        Else

            Dim vft As ViewFamilyType = TryCast(doc.GetElement(viewPlan.GetTypeId()), ViewFamilyType)
            If vft.ViewFamily.ToString <> "FloorPlan" Then
                MsgBox("请在对应的楼层平面中进行绘制。", MsgBoxStyle.OkOnly, "提示：")
                Return
            End If
        End If


        BaseDraw.m_TypeId = CType(m_TypeIdColl(Me.TypeGrid.SelectedRows(0).Cells(1).Value.ToString), ElementId)
        m_Handler.funName = "PickCreateFs"
        m_ExEvent.Raise()
    End Sub
End Class
