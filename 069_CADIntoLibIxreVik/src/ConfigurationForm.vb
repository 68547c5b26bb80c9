' Holds DangerousLevel parameter lists and shows them in one grid that moves between three tabs:
' two preset lists with fixed columns and one editable custom list. Init must be called before the
' form loads, because Load binds the first preset list straight away. Each tab switch wraps the
' matching list in a new BindingList, so the grid works directly on the caller's list objects.
' Only the custom tab shows the add and delete buttons. The checkbox value is copied to isOne only
' when OK is pressed.
Imports RebarChange
Imports System.ComponentModel

Public Class ConfigurationForm
    ''' <summary>
    ''' These hold the caller's own list references, so grid edits, additions and removals change
    ''' the caller's lists.
    ''' </summary>
    Private customlist As List(Of DangerousLevel)
    Private lightList As List(Of DangerousLevel)
    Private centreList As List(Of DangerousLevel)
    ''' <summary>
    ''' Load reads this to set the checkbox, and only OK writes it back, so Cancel leaves the
    ''' caller's value unchanged.
    ''' </summary>
    Public isOne As Boolean
    Public Sub Init(ByVal lightList As List(Of DangerousLevel), ByVal centreList As List(Of DangerousLevel), ByRef customlist As List(Of DangerousLevel))
        Me.lightList = lightList
        Me.centreList = centreList
        Me.customlist = customlist
    End Sub
    Private Sub ConfigurationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnAdd.Visible = False
        btnDel.Visible = False
        chbOne.Checked = isOne
        Dim classList As New BindingList(Of DangerousLevel)(lightList)
        Me.DataGridView1.DataSource = classList
        Me.DataGridView1.Refresh()
        ' The first three columns start read-only because Load shows the first preset list.
        Me.DataGridView1.Columns(0).ReadOnly = True
        Me.DataGridView1.Columns(1).ReadOnly = True
        Me.DataGridView1.Columns(2).ReadOnly = True

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim rowCount As Integer = DataGridView1.Rows.Count '大于0
        ' The number rowCount + 1 is provisional, because the loop below renumbers every item
        ' 1..n; with three rows the new item gets 4, and the items then become 1, 2, 3, 4.
        Dim pd As New DangerousLevel(rowCount + 1, "25", "1")
        customlist.Add(pd)
        ' A fresh BindingList over customlist is needed for the grid to show the item added to the
        ' list.
        Dim classList As New BindingList(Of DangerousLevel)(customlist)
        Me.DataGridView1.DataSource = classList
        Me.DataGridView1.Refresh()
        Dim i As Integer = 1
        For Each var As DangerousLevel In customlist
            var.Number = i
            i += 1
        Next
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        ' Nothing can be deleted from a grid with no columns or rows.
        If DataGridView1.ColumnCount <= 0 Or DataGridView1.RowCount <= 0 Then '没有参数
            Exit Sub
        End If
        ' At least one custom row must always remain.
        If DataGridView1.RowCount = 1 Then
            MessageBox.Show("不能删除最后一行参数", "提示")
            Exit Sub
        End If

        Dim delRow As Integer = DataGridView1.CurrentRow.Index '删除的行
        ' Removing the bound row also removes the item from customlist through the BindingList,
        ' and the renumbering below relies on that; deleting the second of three rows leaves the
        ' numbers 1 and 2.
        DataGridView1.Rows.RemoveAt(delRow)     '执行删除指定行
        Dim i As Integer = 1
        For Each var As DangerousLevel In customlist
            var.Number = i
            i += 1
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Callers should read isOne only after an OK result.
        isOne = chbOne.Checked
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btncel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub TabControl1_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControl1.Selected
        ' Adding the one grid to the selected page's controls moves it out of its previous page.
        ' The tab text decides which list is bound and whether the diameter and sprayerNumber
        ' columns can be edited.
        If Me.TabControl1.SelectedTab.Text = "轻危险级" Then
            TabControl1.TabPages(0).Controls.Add(Me.DataGridView1)
            DataGridView1.Dock = DockStyle.Fill
            btnAdd.Visible = False
            btnDel.Visible = False
            DataGridView1.Columns("diameter").ReadOnly = True
            DataGridView1.Columns("sprayerNumber").ReadOnly = True
            Dim classList As New BindingList(Of DangerousLevel)(Me.lightList)
            Me.DataGridView1.DataSource = classList
            Me.DataGridView1.Refresh()
        ElseIf Me.TabControl1.SelectedTab.Text = "中危险级" Then
            TabControl1.TabPages(1).Controls.Add(Me.DataGridView1)
            DataGridView1.Dock = DockStyle.Fill
            btnAdd.Visible = False
            btnDel.Visible = False
            DataGridView1.Columns("diameter").ReadOnly = True
            DataGridView1.Columns("sprayerNumber").ReadOnly = True
            Dim classList As New BindingList(Of DangerousLevel)(Me.centreList)
            Me.DataGridView1.DataSource = classList
            Me.DataGridView1.Refresh()
        ElseIf Me.TabControl1.SelectedTab.Text = "自定义" Then
            TabControl1.TabPages(2).Controls.Add(Me.DataGridView1)
            DataGridView1.Dock = DockStyle.Fill
            btnAdd.Visible = True
            btnDel.Visible = True
            DataGridView1.Columns("diameter").ReadOnly = False
            DataGridView1.Columns("sprayerNumber").ReadOnly = False
            Dim classList As New BindingList(Of DangerousLevel)(customlist)
            Me.DataGridView1.DataSource = classList
            ' Writes row positions 1..n into the number cells, so the shown numbers start at 1 in
            ' grid order.
            For i As Integer = 0 To DataGridView1.RowCount - 1
                DataGridView1.Rows(i).Cells("number").Value = i + 1
            Next
            Me.DataGridView1.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' This grid drops key-down messages for the up and down arrow keys, so those keys never reach
    ''' the base handler and cannot move the current row. All other messages go to the base WndProc.
    ''' </summary>
    Public Class exDataGridView : Inherits DataGridView
        Private Const WM_KEYDOWN As Integer = &H100
        Private Const WM_KEYUP As Integer = &H101
        Private Const KEYUP As Integer = &H26   '↑
        Private Const KEYDOWN As Integer = &H28 '↓
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            Select Case m.Msg
                Case WM_KEYDOWN
                    If m.WParam = KEYDOWN Then Exit Sub '屏蔽向下键
                    If m.WParam = KEYUP Then Exit Sub '屏蔽向上键
            End Select
            '没按[↑]、[↓]键时，执行基类，运行默认功能
            MyBase.WndProc(m)
        End Sub
    End Class


End Class
