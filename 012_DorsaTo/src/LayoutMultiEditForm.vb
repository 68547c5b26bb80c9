' Collects conduit line settings from this dialog and hands them back through ConduitItem. Key
' filters limit typing to digits, plus a decimal point for scale and section area. The OK handler
' then parses each field, treating a blank number as 0 and blank text as an empty string. Any
' unparsable number shows a message and stops before anything is stored, so the caller should read
' ConduitItem only after DialogResult is OK.
Imports System.Windows.Forms
Imports WelreMex

Public Class LayoutMultiEditForm
    Private _MultiEditHandle As Action(Of ConduitLineItem)

    Sub New(ByVal action As Action(Of ConduitLineItem))

        ' 此调用是设计器所必需的。
        InitializeComponent()
        _MultiEditHandle = action

    End Sub

    Private _conduitItem As ConduitLineItem
    ''' <summary>
    ''' Stays Nothing until an OK click gets past every parse check, and Cancel does not clear an
    ''' earlier value.
    ''' </summary>
    Public ReadOnly Property ConduitItem() As ConduitLineItem
        Get
            Return _conduitItem
        End Get
    End Property

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        '点击确认后，将对话框修改的参数返回上一级函数
        Dim conduitItem As New ConduitLineItem

        If String.IsNullOrEmpty(Me.cbxLineCount.Text) Then
            conduitItem.LineCount = 0
        Else
            Dim lineCount As Integer
            ' Pasted text skips the key filter, so parsing can still fail here, and Exit Sub
            ' returns before ConduitItem or DialogResult are set.
            If Not Integer.TryParse(Me.cbxLineCount.Text, lineCount) Then
                MessageBox.Show("请输入有效的数字。")
                Exit Sub
            End If
            conduitItem.LineCount = lineCount
        End If

        If String.IsNullOrEmpty(Me.cbxScale.Text) Then
            conduitItem.Scale = 0
        Else
            Dim scale As Double
            ' Example: "1.2.3" passes the key filter because each key is a digit or dot, but
            ' TryParse rejects it.
            If Not Double.TryParse(Me.cbxScale.Text, scale) Then
                MessageBox.Show("请输入有效的数字。")
                Exit Sub
            End If
            conduitItem.Scale = scale
        End If

        conduitItem.WeakStrongElec = IIf(String.IsNullOrEmpty(Me.cbxWeakStrongElect.Text), String.Empty, Me.cbxWeakStrongElect.Text)
        conduitItem.Specification = IIf(String.IsNullOrEmpty(Me.cbxSpecification.Text), String.Empty, Me.cbxSpecification.Text)

        conduitItem.ClassType = IIf(String.IsNullOrEmpty(Me.cbxClassType.Text), String.Empty, Me.cbxClassType.Text)
        If String.IsNullOrEmpty(Me.txtSectionArea.Text) Then
            conduitItem.SectionArea = 0
        Else
            Dim sectionArea As Double
            If Not Double.TryParse(Me.txtSectionArea.Text, sectionArea) Then
                MessageBox.Show("请输入有效的数字。")
                Exit Sub
            End If
            conduitItem.SectionArea = sectionArea
        End If

        ' Stored only after all three numbers parse, so a failed attempt never leaves a partly
        ' filled item.
        _conduitItem = conduitItem
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cbxScale_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbxScale.KeyPress, txtSectionArea.KeyPress
        '输入只能是数字或小数点
        If (Not Char.IsNumber(e.KeyChar)) AndAlso (e.KeyChar <> ChrW(8)) AndAlso (e.KeyChar <> ".") Then
            ' ChrW(8) is Backspace, let through so typed text can still be edited.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' No decimal point is accepted here, because the count is read with Integer.TryParse.
    ''' </summary>
    Private Sub cbxLineCount_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbxLineCount.KeyPress
        If (Not Char.IsNumber(e.KeyChar)) AndAlso (e.KeyChar <> ChrW(8)) Then
            e.Handled = True
        End If
    End Sub
End Class
