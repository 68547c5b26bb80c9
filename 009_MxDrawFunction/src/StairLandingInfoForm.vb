' Edits the rebar details of a stair landing: the face or bottom bars, and the negative bars with
' optional distribution bars and a length. The caller passes current values to init, which fills
' the inputs and disables any group whose value is blank. Load fills the three dropdowns from the
' rebar database. OK validates only the enabled groups, writes the results to the public fields,
' and closes with DialogResult.OK. Clicking an input records its text as the value to restore if
' validation fails.
Imports RebarEngine
Public Class StairLandingInfoForm

    Public newGjValue As String = ""          '面筋(底筋)配筋修改后的值
    Public newFjValue As String = ""          '负筋配筋修改后的值
    Public fjLen As Double = 0          '负筋长度
    ''' <summary>
    ''' Holds the four values given to init under the keys gjxx, fj, fbj and len.
    ''' </summary>
    Dim xxCol As Collection = Nothing
    ''' <summary>
    ''' Restore values, first set by init and then refreshed by the Click handlers, written back
    ''' into a box whose new text fails validation.
    ''' </summary>
    Dim OldValue_pjxx As String '修改前的值
    Dim OldValue_fj As String
    Dim OldValue_fbj As String
    Dim OldValue_fjcd As String

    Private Sub CancleBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancleBtn.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click

        If MjOrDjBox.Enabled = True Then
            ' Normalises the entry before it is checked, so "c8-200 " becomes "C8@200".
            newGjValue = Me.GjTextBox.Text.ToUpper.Replace("-", "@").Replace(" ", "")
            If newGjValue.Length = 0 Then
                BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("面筋(底筋)配筋信息不允许为空！", "提示", "",
                       MessageBoxButtons.OK, MessageBoxIcon.None,
                       MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                Exit Sub
            End If

            Dim cItem As String = "楼梯"
            Dim cLineType As String = "楼梯边缘构件箍筋"
            Dim str As String = ""

            ' Verify fills str with the message to show when the text does not match the rules for
            ' this line type. On failure the old text is restored and the dialog stays open.
            If RegexLib.RegexClass.Verify(cLineType, newGjValue, str) = False Then

                BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox(str, "提示", "",
                       MessageBoxButtons.OK, MessageBoxIcon.None,
                       MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)

                '恢复之前的值
                Me.GjTextBox.Text = OldValue_pjxx

                Exit Sub

            End If

        End If


        ' This group is disabled by init when no negative bar value was given. Its public fields
        ' then keep their earlier values, which start as "" and 0.
        If FjBox.Enabled = True Then

            Dim newFj As String = Me.FjTextBox.Text.ToUpper.Replace("-", "@").Replace(" ", "")
            Dim newFbj As String = Me.FbjTextBox.Text.ToUpper.Replace("-", "@").Replace(" ", "")
            Dim newLen As String = Me.TextBox4.Text.Replace(" ", "")
            If newFj.Length = 0 Then
                BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("负筋钢筋信息不允许为空！", "提示", "",
                       MessageBoxButtons.OK, MessageBoxIcon.None,
                       MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                Exit Sub
            End If
            If newLen.Length = 0 Then
                BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("负筋长度信息不允许为空！", "提示", "",
                       MessageBoxButtons.OK, MessageBoxIcon.None,
                       MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                Exit Sub
            End If


            Dim cItem As String = "楼梯"
            Dim cLineType As String = "楼梯边缘构件箍筋"
            Dim str As String = ""

            If RegexLib.RegexClass.Verify(cLineType, newFj, str) = False Then

                BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("负筋：" & str, "提示", "",
                       MessageBoxButtons.OK, MessageBoxIcon.None,
                       MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)

                '恢复之前的值
                Me.FjTextBox.Text = Me.OldValue_fj

                Exit Sub

            End If

            ' The distribution bar is optional and is checked only when something was entered.
            If newFbj.Length > 0 Then
                If RegexLib.RegexClass.Verify(cLineType, newFbj, str) = False Then

                    BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("分布筋：" & str, "提示", "",
                       MessageBoxButtons.OK, MessageBoxIcon.None,
                       MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)

                    '恢复之前的值
                    Me.FbjTextBox.Text = Me.OldValue_fbj

                    Exit Sub

                End If
            End If


            ' OrElse stops at the first failed test, so CDbl and CInt never run on text that is
            ' not numeric. "1200" passes, while "0" and "-5" fail the > 0 test. "12.5" fails
            ' because CInt rounds it to 12, which is not equal to 12.5.
            If Not IsNumeric(newLen) OrElse CDbl(newLen) <= 0 OrElse Not CDbl(newLen) = CInt(newLen) Then
                BaseControlLib.MessageHelper.MessageBoxEx.ShowMessageBox("负筋长度请输入大于0的正整数！", "提示", "",
                       MessageBoxButtons.OK, MessageBoxIcon.None,
                       MessageBoxDefaultButton.Button1, MessageBoxOptions.ServiceNotification)
                '恢复之前的值
                Me.TextBox4.Text = Me.OldValue_fjcd
                Exit Sub
            End If
            ' Joins the bars into one string, such as "C10@150(C8@200)" when a distribution bar is
            ' given, or "C10@150" when it is not.
            newFjValue = newFj

            If newFbj.Length > 0 Then
                newFjValue = newFjValue & "(" & newFbj & ")"
            End If

            fjLen = CDbl(newLen)
        End If
        ' This is reached only when every enabled group passed validation.
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub InfoModifyForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Offers the same list of choices in all three dropdowns. It falls back to two built-in
        ' values when the query returns nothing.
        Dim GJList As String() = SqlRebarData.Load_pub_gj_input("楼梯边缘构件箍筋")
        If GJList Is Nothing OrElse GJList.Length = 0 Then
            GJList = {"C8@200", "C12@200"}
        End If
        For Each GJGj In GJList
            GjTextBox.Items.Add(GJGj)
            FjTextBox.Items.Add(GJGj)
            FbjTextBox.Items.Add(GJGj)
        Next
    End Sub

    ''' <summary>
    ''' A null or whitespace gjxx or fj disables its group, so OK neither checks nor returns it. fbj
    ''' and len are shown only together with fj.
    ''' </summary>
    Sub init(gjxx As String, fj As String, fbj As String, len As String)
        xxCol = New Collection()
        xxCol.Add(gjxx, "gjxx")
        xxCol.Add(fj, "fj")
        xxCol.Add(fbj, "fbj")
        xxCol.Add(len, "len")

        If String.IsNullOrWhiteSpace(gjxx) Then
            Me.MjOrDjBox.Enabled = False
        Else
            Me.GjTextBox.Text = gjxx
            Me.OldValue_pjxx = gjxx
        End If

        If String.IsNullOrWhiteSpace(fj) Then
            Me.FjBox.Enabled = False
        Else
            Me.FjTextBox.Text = fj
            Me.FbjTextBox.Text = fbj
            Me.TextBox4.Text = len

            Me.OldValue_fj = fj
            Me.OldValue_fbj = fbj
            Me.OldValue_fjcd = len
        End If
    End Sub

    ''' <summary>
    ''' This handler is wired to Click, not to selection changes. It stores the text shown at the
    ''' moment of clicking as the value to restore.
    ''' </summary>
    Private Sub GjTextBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GjTextBox.Click
        OldValue_pjxx = Me.GjTextBox.Text
    End Sub

    Private Sub FjTextBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FjTextBox.Click
        OldValue_fj = Me.FjTextBox.Text
    End Sub

    Private Sub FbjTextBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FbjTextBox.Click
        OldValue_fbj = Me.FbjTextBox.Text
    End Sub

    ''' <summary>
    ''' This handler is also wired to Click, not to TextChanged. It keeps the length to restore if
    ''' the new one is rejected.
    ''' </summary>
    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.Click
        OldValue_fjcd = Me.TextBox4.Text
    End Sub
End Class
