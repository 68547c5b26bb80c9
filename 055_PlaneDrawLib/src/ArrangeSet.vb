'铺排属性修改
Public Class ArrangeSet
    ''' <summary>
    ''' Full length for the percentage conversions; while it is zero, both TextChanged handlers exit
    ''' at once and the two boxes are not linked.
    ''' </summary>
    Public length As Double '错位搭接长度
    Public FrMData As ppSetProperty
    Private Sub ArrangeSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting TxtBox_Malposed here fires its TextChanged handler, so the percentage box is
        ' filled as well when length is nonzero.
        If FrMData IsNot Nothing Then
            TxtBox_Offset.Text = FrMData.offset
            TxtBox_Width.Text = FrMData.width
            TxtBox_Standard.Text = FrMData.stand
            TxtBox_Vertical.Text = FrMData.vert
            TxtBox_Malposed.Text = FrMData.cd


        End If
    End Sub

    ''' <summary>
    ''' This handler and the next one write into each other's box. With length 200, typing 25 here
    ''' writes 50 there, and that handler writes 25 back.
    ''' </summary>
    Private Sub TxtBox_Bfb_TextChanged(sender As Object, e As EventArgs) Handles TxtBox_Bfb.TextChanged
        If length = 0 Then Exit Sub
        If Not IsNumeric(TxtBox_Bfb.Text) OrElse CDbl(TxtBox_Bfb.Text) > 100 OrElse CDbl(TxtBox_Bfb.Text) < 0 Then
            MsgBox("请输入合适的百分比", MsgBoxStyle.Information, "提示")
            ' An invalid percentage is restored from the current distance. For example, distance
            ' 50 with length 200 gives 25.
            TxtBox_Bfb.Text = CInt(TxtBox_Malposed.Text / length * 100)
        Else
            TxtBox_Malposed.Text = CInt(length * CDbl(TxtBox_Bfb.Text) / 100)
        End If
    End Sub

    Private Sub TxtBox_Malposed_TextChanged(sender As Object, e As EventArgs) Handles TxtBox_Malposed.TextChanged
        If length = 0 Then Exit Sub
        Dim ttt As String = TxtBox_Malposed.Text

        If Not IsNumeric(ttt) OrElse CDbl(ttt) < 0 OrElse CDbl(ttt) > length Then
            MsgBox("请输入0-" & length & "的数字", MsgBoxStyle.Information, "提示")
            ' An invalid distance is reset to a quarter of length (200 gives 50). That text change
            ' re-enters this handler, which sets the percentage to 25.
            TxtBox_Malposed.Text = CInt(length / 4)
        Else
            TxtBox_Bfb.Text = (CDbl(TxtBox_Malposed.Text) / length * 100)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves four boxes. Standard and vertical fall back to 5, and offset and width
    ''' fall back to 0.
    ''' </summary>
    Private Sub TxtBox_Offset_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtBox_Offset.Validating, TxtBox_Vertical.Validating, TxtBox_Standard.Validating, TxtBox_Width.Validating
        Dim tx As TextBox = sender
        Dim str As String = tx.Text
        If Not IsNumeric(str) OrElse CDbl(str) < 0 Then
            MsgBox("请输入非负数", MsgBoxStyle.Information, "提示")

            If tx.Name = "TxtBox_Standard" OrElse tx.Name = "TxtBox_Vertical" Then tx.Text = 5 Else tx.Text = 0
        End If
    End Sub

    Private Sub Btn_Arrok_Click(sender As Object, e As EventArgs) Handles Btn_Arrok.Click
        ' Only the distance is checked here. The other boxes are guarded only by the Validating
        ' handler.
        If Not IsNumeric(TxtBox_Malposed.Text) Then
            MsgBox("请输入数字", MsgBoxStyle.Information, "提示")
            Exit Sub
        End If
        Dim frm As New ppSetProperty
        frm.offset = CDbl(TxtBox_Offset.Text)
        frm.width = CDbl(TxtBox_Width.Text)
        frm.stand = CDbl(TxtBox_Standard.Text)
        frm.vert = CDbl(TxtBox_Vertical.Text)
        frm.cd = CDbl(TxtBox_Malposed.Text)
        FrMData = frm
        ' Setting DialogResult closes a modal dialog with OK. Closing through Btn_ArrReplace
        ' leaves FrMData unchanged.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Btn_ArrReplace_Click(sender As Object, e As EventArgs) Handles Btn_ArrReplace.Click
        Me.Close()
    End Sub
End Class
Public Class ppSetProperty
    Public offset As Double '铺排面偏移
    Public width As Double '灰缝宽
    Public stand As Double '水平
    Public vert As Double '垂直
    Public cd As Double '错开距离
End Class
