' LDMQJForm, the window of 楼地面起卷 (floor upturn), which DecorateLDMQJ opens and LDMQJEx serves, and the tree lacks:
' written from those callers after DecorateForm. The grid lists the upturn types (id, name, 起卷高度) that pass the
' rules (RuleSetting); its edits, the type buttons and the three placing modes go to LDMQJEx through an external event.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

Public Class LDMQJForm
    Private m_doc As Document = Nothing
    Public m_Handler As LDMQJEx
    Public m_ExEvent As ExternalEvent
    Public m_data As DataSaveInDataStorage

    Public m_TypeIdColl As New Collection
    Public m_newlist As New List(Of String)
    Public m_oldValue As String = ""
    Public m_check1 As Boolean = False
    Public m_check2 As Boolean = False
    Public m_text1 As String = ""
    Public m_text2 As String = ""

    ''' <summary>"选板布置", "选房间布置" or "手动布置": the button last pressed.</summary>
    Public DrawType As String = ""
    ''' <summary>The type of the selected row when a placing button was pressed.</summary>
    Public TypeID As ElementId = Nothing

    Private m_bCellValueChangedMsg As Boolean = False

    Public Sub Init(doc As Document)
        m_doc = doc
        m_Handler = New LDMQJEx
        m_Handler.ZsForm = Me
        m_ExEvent = ExternalEvent.Create(m_Handler)

        Dim tran As New Transaction(m_doc, "生成数据集")
        Try
            tran.Start()
            m_data = New DataSaveInDataStorage(m_doc)
            tran.Commit()
        Catch ex As Exception
            tran.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
        DecorateForm.GetZSRules(doc, Text, m_data, m_check1, m_check2, m_text1, m_text2)
        UpdateTypeGrid(New List(Of String))
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the document's upturn types. Duplicate names and types that fail the rules are left out,
    ''' except ids listed in newlist.
    ''' </summary>
    Public Sub UpdateTypeGrid(newlist As List(Of String))
        m_bCellValueChangedMsg = False
        m_TypeIdColl.Clear()
        TypeGrid.Rows.Clear()
        For Each elem As Element In Decorate.GetZsType(m_doc, Decorate.ldmqjClassid)
            If m_TypeIdColl.Contains(elem.Name) Then
                MsgBox("构件类型名称重复(" & elem.Name & ")！", vbOKOnly, "提示：")
                Continue For
            End If
            If Not newlist.Contains(elem.Id.ToString) AndAlso Not CheckRule(elem) Then Continue For
            TypeGrid.Rows.Add(elem.Id.IntegerValue, elem.Name, RevitDBOClass.GetPropertyValue(elem, "起卷高度", m_doc))
            m_TypeIdColl.Add(elem.Id, elem.Name)
        Next
        m_bCellValueChangedMsg = True
    End Sub

    ''' <summary>The upturn types are wall types: rule 1 compares the wall width in mm, rule 2 the name's keywords.</summary>
    Public Function CheckRule(ele As Element) As Boolean
        If m_check1 Then
            Dim tep As Double = 0.0
            If TypeOf ele Is WallType Then tep = DirectCast(ele, WallType).Width
            Dim thick As Integer = tep * 304.8
            If thick > CInt(m_text1) Then Return False
        End If
        If m_check2 Then
            For Each tep As String In m_text2.Split({","c, "，"c})
                If ele.Name.Contains(tep) Then Return True
            Next
            Return False
        End If
        Return True
    End Function

    ''' <summary>Stores the rules under the window's title, as DecorateForm does; LDMQJEx runs it (isSave).</summary>
    Public Sub SetRule()
        Dim t As New Transaction(m_doc, "保存数据集")
        Try
            t.Start()
            m_data.SetPropertyValue(Text & "规则", m_check1 & "," & m_check2 & "," & m_text1)
            m_data.SetPropertyValue(Text & "关键字", m_text2)
            t.Commit()
        Catch ex As Exception
            t.RollBack()
            MsgBox(ex.StackTrace + ex.Message)
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim form As New RuleSetting
        form.CheckBox1.Checked = m_check1
        form.CheckBox2.Checked = m_check2
        form.TextBox1.Text = m_text1
        form.TextBox2.Text = m_text2
        form.CheckBox1.Text = "墙体厚度（mm）≤"
        If form.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            m_check1 = form.CheckBox1.Checked
            m_check2 = form.CheckBox2.Checked
            m_text1 = form.TextBox1.Text
            m_text2 = form.TextBox2.Text
            m_newlist.Clear()
            UpdateTypeGrid(m_newlist)
            m_Handler.isSave = True
            m_ExEvent.Raise()
        End If
    End Sub

    ''' <summary>Takes the selected row's type into TypeID and hands the mode to LDMQJEx; False when no type is selected.</summary>
    Private Function Place(mode As String) As Boolean
        If TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请先选择类型再布置！", vbOKOnly, "提示")
            Return False
        End If
        TypeID = New ElementId(CInt(TypeGrid.SelectedRows(0).Cells(0).Value))
        DrawType = mode
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
        Return True
    End Function

    Private Sub BtnFloor_Click(sender As Object, e As EventArgs) Handles BtnFloor.Click
        Place("选板布置")
    End Sub

    Private Sub BtnRoom_Click(sender As Object, e As EventArgs) Handles BtnRoom.Click
        ' 选房间布置 opens AutoLDMQJForm, which chooses its own types
        DrawType = "选房间布置"
        m_Handler.funName = "CreateZS"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnManual_Click(sender As Object, e As EventArgs) Handles BtnManual.Click
        Place("手动布置")
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        m_Handler.funName = "AddType"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        If TypeGrid.SelectedRows.Count = 0 Then
            MsgBox("请选择一个构件类型", vbOKOnly, "提示")
            Return
        End If
        m_Handler.funName = "CopyType"
        m_ExEvent.Raise()
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        If TypeGrid.SelectedRows.Count = 0 Then Return
        m_Handler.funName = "DeleteType"
        m_ExEvent.Raise()
    End Sub

    Private Sub TypeGrid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles TypeGrid.CellBeginEdit
        m_oldValue = CStr(TypeGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
    End Sub

    Private Sub TypeGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles TypeGrid.CellValueChanged
        ' Ignored while UpdateTypeGrid fills the rows. A value that LDMQJEx puts back after a refused edit comes here
        ' again; LDMQJEx passes over that one call.
        If Not m_bCellValueChangedMsg OrElse e.RowIndex < 0 Then Return
        m_Handler.changeCell = e
        m_Handler.funName = "TypeGridValueChange"
        m_ExEvent.Raise()
    End Sub

    Private Sub LDMQJForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub
End Class
