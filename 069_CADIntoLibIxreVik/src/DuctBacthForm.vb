' A dialog for picking a duct system type, a duct type and a bottom offset for a batch change,
' which it returns through the three public string fields. Init must run before the form is shown:
' it binds both dictionaries to the combo boxes, adding any missing current value with an
' ElementId of -1 so that it can be selected, and fills the offset box. OK copies the displayed
' texts into those fields.
Imports Autodesk.Revit.DB
Imports RebarChange
Public Class DuctBacthForm

    '风管系统
    Dim systemDic As New Dictionary(Of String, ElementId)
    '风管类型
    Dim LineDic As New Dictionary(Of String, ElementId)
    '底部偏移值
    Dim offsetText As String

    '返回值
    Public systemType As String
    Public lineType As String
    Public newOffsetValue As String

    Sub Init(systemDic As Dictionary(Of String, ElementId), LineDic As Dictionary(Of String, ElementId), offsetValue As String, systemtypeValue As String, linetypeValue As String)
        Me.systemDic = systemDic
        Me.LineDic = LineDic
        If systemDic.ContainsKey(systemtypeValue) = False Then
            ' This also adds to the caller's dictionary, because the parameter is the same object
            ' that is stored in Me.systemDic.
            systemDic.Add(systemtypeValue, New ElementId(-1))

        End If
        Dim sourceBIND As New BindingSource
        sourceBIND.DataSource = systemDic
        Me.CboXTType.DataSource = sourceBIND
        Me.CboXTType.DisplayMember = "Key"
        Me.CboXTType.ValueMember = "Value"
        ' After the add above the key is always present, so IndexOf finds a real index here.
        Dim indexSYs As Integer = Array.IndexOf(systemDic.Keys.ToArray, systemtypeValue)
        Me.CboXTType.SelectedIndex = indexSYs

        '复用
        If LineDic.ContainsKey(linetypeValue) = False Then
            LineDic.Add(linetypeValue, New ElementId(-1))
        End If
        Dim sourceBI As New BindingSource
        sourceBI.DataSource = LineDic
        Me.CboGTType.DataSource = sourceBI
        Me.CboGTType.DisplayMember = "Key"
        Me.CboGTType.ValueMember = "Value"
        indexSYs = Array.IndexOf(LineDic.Keys.ToArray, linetypeValue)
        Me.CboGTType.SelectedIndex = indexSYs




        ' "不进行替换" is passed through as text; any other value must parse as a Double or CDbl
        ' throws.
        If offsetValue <> "不进行替换" Then
            ' CInt rounds half to even, so "12.5" shows as 12.
            Me.TxbOffset.Text = CInt(CDbl(offsetValue)).ToString
        Else
            Me.TxbOffset.Text = "不进行替换"
        End If
        ' This is the fallback text that TxbOffset_Leave restores when the input is invalid.
        Me.offsetText = TxbOffset.Text

    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ' The displayed names are returned, not the bound ElementId values.
        systemType = CboXTType.Text
        lineType = CboGTType.Text
        newOffsetValue = TxbOffset.Text
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BtnCel_Click(sender As Object, e As EventArgs) Handles BtnCel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub BacthForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub TxbOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxbOffset.KeyPress
        InputTextDecideClass.InputTextlimited(e, InputTextDecideClass.InputType.PositiveIntegerWithNull)
    End Sub
    '鼠标点击控件
    Private Sub DuctBacthForm_MouseClick(sender As Object, e As MouseEventArgs) Handles MyBase.MouseClick

        ' Moving focus to OK raises TxbOffset's Leave, so a click on the form also validates the
        ' offset.
        BtnOK.Select()

    End Sub
    Private Sub TxbOffset_Leave(sender As Object, e As EventArgs) Handles TxbOffset.Leave
        ' The sentinel text is accepted as is and skips the numeric check.
        If String.IsNullOrEmpty(TxbOffset.Text) = False AndAlso TxbOffset.Text = "不进行替换" Then
            Return
        End If

        ' Invalid text reverts to the text shown by Init, including the "不进行替换" case.
        If InputTextDecideClass.NumberMatch(TxbOffset.Text, 4, True, True) = False Then
            TxbOffset.Text = offsetText
            ' Focus is pulled back so the user stays in the box after the revert.
            TxbOffset.Focus()
            Return
        End If
    End Sub

End Class
