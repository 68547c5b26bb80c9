' A dialog that shows one BillRuleSetData entry and lets the user pick other entries from a grid,
' plus checkbox and combo options. The constructor filters the list, Load binds it, and Button1
' records the choices in public fields and lisDataRow before closing with OK.
Imports System.ComponentModel

Public Class CopyTo
    Private listData As BillRuleSetData
    ''' <summary>
    ''' Built in the constructor as a new list, not the caller's list.
    ''' </summary>
    Private listofData As BindingList(Of BillRuleSetData)
    Public Class CopytoData
        Public Property IsCheck As Boolean
        Public Property qd_no As String
        Public Property qd_name As String
        Public Property unit As String
        Public Property id As Integer
        Sub New(qd_no As String, qd_name As String, unit As String, Optional isCheck As Boolean = False)
            Me.qd_no = qd_no
            Me.qd_name = qd_name
            Me.unit = unit
            Me.IsCheck = isCheck
            Me.id = id
        End Sub
    End Class
    Public Property lisDataRow As List(Of BillRuleSetData) = New List(Of BillRuleSetData)
    Public XMTZ As Boolean = False
    Public GZMC As Boolean = False
    Public FBMC As Boolean = False
    Public QD As Boolean = False

    Public select1 As String = ""
    Public Sub New(listData As BillRuleSetData, listofData As BindingList(Of BillRuleSetData))
        Me.listData = listData
        Dim copy As New BindingList(Of BillRuleSetData)
        For Each oneData In listofData
            ' Every entry sharing the source's qd_no is skipped, the source included; with numbers
            ' A, B, A and source A, only B remains.
            If oneData.qd_no = listData.qd_no Then Continue For
            copy.Add(oneData)
        Next
        Me.listofData = copy
        InitializeComponent()
        ' Items can only be added after InitializeComponent creates ComboBox1; the default text
        ' matches the first item.
        ComboBox1.Items.Add("专业 + 构件类型 + 计算项目 + 规则")
        ComboBox1.Items.Add("专业 + 构件类型 + 计算项目(规则清空)")
        ComboBox1.Items.Add("专业 + 构件类型(计算项目、规则清空)")
        ComboBox1.Items.Add("专业(构件类型、计算项目、规则清空)")
        ComboBox1.Text = "专业 + 构件类型 + 计算项目 + 规则"

    End Sub

    Private Sub CopyTo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Number, name and unit are joined with no separators.
        Label2.Text = listData.qd_no & listData.qd_name + listData.Unit
        gcAccount.DataSource = listofData
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' These flags only ever go from False to True; an unchecked box leaves the field as it
        ' was.
        If CheckBox1.Checked Then
            GZMC = True
        End If
        If CheckBox2.Checked Then
            FBMC = True
        End If
        If CheckBox3.Checked Then
            QD = True
        End If
        If CheckBox5.Checked Then
            XMTZ = True
        End If
        If CheckBox4.Checked Then
            ' select1 stays empty unless CheckBox4 is checked.
            select1 = ComboBox1.SelectedItem.ToString
        End If
        ' GetSelectedRows gives row handles; each is turned back into its bound entry and appended
        ' to lisDataRow.
        For Each row As Integer In gvAccount.GetSelectedRows
            lisDataRow.Add(gvAccount.GetRow(row))
        Next
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Cancel leaves every public field unchanged.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

End Class
