' A dialog for picking a system type, a pipe type and an offset, which hands the choices back
' through public fields. The caller must call Init before showing it. Init fills both combo boxes
' and the offset box, and OK copies their current texts into systemType, pipeType and
' newOffsetValue before closing with DialogResult.OK. The offset box keeps either a number or the
' fixed no-replace text, and it falls back to the Init text when NumberMatch rejects it.
Imports Autodesk.Revit.DB
Imports System.Windows.Controls
Imports System.Windows.Forms
Imports RebarChange.InputTextDecideClass
Public Class BacthForm
    ''' <summary>
    ''' Holds the text Init put in the offset box, so Leave can restore it after rejected input.
    ''' </summary>
    Dim offsetText As String
    Public systemType, pipeType, newOffsetValue As String
    Public Sub Init(systemDic As Dictionary(Of String, ElementId), pipeDic As Dictionary(Of String, ElementId), offsetValue As String, systemtypeValue As String, pipetypeValue As String)
        Dim Sysbs As New BindingSource
        ' The current name is added with ElementId(-1) so it is always selectable, which also
        ' changes the caller's dictionary.
        If Not systemDic.ContainsKey(systemtypeValue) Then
            systemDic.Add(systemtypeValue, New ElementId(-1))
        End If
        Sysbs.DataSource = systemDic
        CboXTType.DataSource = Sysbs
        CboXTType.DisplayMember = "Key"
        CboXTType.ValueMember = "Value"
        Dim list = systemDic.Keys.ToArray
        ' IndexOf cannot return -1 here, because the Add above guarantees the key exists.
        Dim index = Array.IndexOf(list, systemtypeValue)
        CboXTType.SelectedIndex = index

        If Not pipeDic.ContainsKey(pipetypeValue) Then
            pipeDic.Add(pipetypeValue, New ElementId(-1))
        End If
        Dim Pipebs As New BindingSource
        Pipebs.DataSource = pipeDic
        CboGTType.DataSource = Pipebs
        CboGTType.DisplayMember = "Key"
        CboGTType.ValueMember = "Value"
        list = pipeDic.Keys.ToArray
        index = Array.IndexOf(list, pipetypeValue)
        CboGTType.SelectedIndex = index

        ' offsetValue must be the no-replace text or something CDbl can parse, or Init throws.
        If offsetValue <> "不进行替换" Then
            ' Shown with its full value, e.g. "12.6" shows 12.6.
            TxbOffset.Text = CDbl(offsetValue).ToString
        Else
            TxbOffset.Text = offsetValue
        End If
        Me.offsetText = TxbOffset.Text

    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        '退出时保存
        systemType = CboXTType.Text
        ' Callers get the displayed names, not the ElementId values.
        pipeType = CboGTType.Text
        newOffsetValue = TxbOffset.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCel_Click(sender As Object, e As EventArgs) Handles BtnCel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub BacthForm_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub TxbOffset_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxbOffset.KeyPress
        InputTextlimited(e, InputType.Double)
    End Sub

    Private Sub TxbOffset_Leave(sender As Object, e As EventArgs) Handles TxbOffset.Leave
        If Not String.IsNullOrEmpty(TxbOffset.Text) AndAlso TxbOffset.Text = "不进行替换" Then
            Return
        End If
        If Not NumberMatch(TxbOffset.Text, 4, True, True) Then
            ' Invalid text reverts to the text shown by Init, including the "不进行替换" case.
            TxbOffset.Text = offsetText
            TxbOffset.Focus()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Selecting the button takes focus from the offset box, which runs its Leave check.
    ''' </summary>
    Private Sub BacthForm_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        BtnOK.Select()
    End Sub
End Class
