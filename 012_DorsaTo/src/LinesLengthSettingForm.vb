' Lets the user edit the length of each line of a conduit item in a grid. On load, each entry from
' GetLengthArray becomes a grid row, and the row's Tag holds the length text. Two handlers apply
' the same input rules: the cell editor's Validating shows a message box, while the grid's
' ValidatingEditor sets ErrorText. Multi-edit writes one value to every selected row. OK joins all
' Tags with commas into LinesLength.
Imports System.ComponentModel
Imports System.Text
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports WelreMex
Imports ComponentFunctionLib
Public Class LinesLengthSettingForm
    Private _conduitItem As ConduitLineItem
    Private _listData As New List(Of TreeNodeItem)
    Public Sub New(lineItem As ConduitLineItem)
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me._conduitItem = lineItem
    End Sub
    Private Sub LinesLengthSettingForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' If GetLengthArray returns Nothing, the grid binds to an empty list and OK leaves
        ' LinesLength unchanged.
        Dim lengths As String() = Me._conduitItem.GetLengthArray
        If lengths IsNot Nothing Then
            Dim kk As Integer = 1
            For Each item In lengths
                ' kk gives each row a 1-based id and label, so three lengths produce rows labelled
                ' 配线1, 配线2 and 配线3.
                Dim treeItem As New TreeNodeItem(kk, 0, "配线" & kk.ToString, 0)
                treeItem.Tag = item
                Me._listData.Add(treeItem)
                kk = kk + 1
            Next
        End If
        gdcLength.DataSource = Me._listData
        ' Clicking Cancel then skips validation, so an invalid value in the editor cannot hold
        ' focus and block closing.
        btnCancel.CausesValidation = False
    End Sub
    Private Sub cbxLineLength_Validating(sender As Object, e As CancelEventArgs) Handles cbxLineLength.Validating
        Dim key As String = Convert.ToString(Me.gvLength.GetFocusedValue)
        Dim lengthValue As String = CType(sender, DevExpress.XtraEditors.BaseEdit).Text
        If String.IsNullOrEmpty(lengthValue) = True Then
            MsgBox("长度不能为空")
            e.Cancel = True
        Else
            ' The literal 自动匹配 passes without any numeric check.
            If lengthValue.Equals("自动匹配") = True Then
                '不对，自动匹配在外部处理
            Else
                Dim value As Double
                If Double.TryParse(lengthValue, value) = False Then
                    MsgBox("输入格式不正确")
                    e.Cancel = True
                Else
                    ' "0" or "-1" parse but are rejected here, while "2.5" passes.
                    If value <= 0 Then
                        MsgBox("长度必须大于0")
                        e.Cancel = True
                    End If
                End If
            End If
        End If


    End Sub
    Private Sub gvLength_ValidatingEditor(sender As Object, e As BaseContainerValidateEditorEventArgs) Handles gvLength.ValidatingEditor
        Dim lengthValue As Object = e.Value
        If String.IsNullOrEmpty(lengthValue) = True Then
            e.ErrorText = "长度不能为空"
            e.Valid = False
        Else
            If lengthValue.Equals("自动匹配") = True Then
                '不对，自动匹配在外部处理
            Else
                Dim value As Double
                If Double.TryParse(lengthValue, value) = False Then
                    e.ErrorText = "输入格式不正确"
                    e.Valid = False
                Else
                    If value <= 0 Then
                        e.ErrorText = "长度必须大于0"
                        e.Valid = False
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub btnMultiEdit_Click(sender As Object, e As EventArgs) Handles btnMultiEdit.Click
        Dim rowHandles As Integer() = Me.gvLength.GetSelectedRows
        ' If no rows are selected, no dialog opens.
        If rowHandles.Count > 0 Then
            Using form As New MultiEditLineLengthForm
                If form.ShowDialog = DialogResult.OK Then
                    For Each rowIndex In rowHandles
                        Dim item As TreeNodeItem = Me.gvLength.GetRow(rowIndex)
                        ' Every selected row gets the same value, and RefreshData then redraws the
                        ' grid.
                        item.Tag = form.LengthValue
                    Next
                    Me.gvLength.RefreshData()
                End If
            End Using
        End If
    End Sub
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim sb As New StringBuilder
        For Each item In Me._listData
            ' For Tags "3", "自动匹配" and "4.5", the builder holds "3,自动匹配,4.5," and TrimEnd removes
            ' the trailing comma.
            sb.Append(item.Tag)
            sb.Append(",")
        Next
        If sb.Length > 0 Then
            Me._conduitItem.LinesLength = sb.ToString.TrimEnd(",")
        End If
        ' Setting DialogResult closes the modal form and returns OK to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closing this way leaves LinesLength as it was, and the edited rows are discarded.
        Me.Close()
    End Sub
End Class
