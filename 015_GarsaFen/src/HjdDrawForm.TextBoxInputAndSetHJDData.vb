' Event handlers of the drawing form turn user edits into requests for an external handler. Each
' request sets m_Handler.FunStr, and for previews also m_Handler.HjdTs, before calling
' m_ExEvent.Raise, so those fields must be filled first. Each TextChanged handler writes its box's
' text into one slot, chosen by m_TabIndex, of a five-entry comma list held on one of HJDData1 to
' HJDData8. A SetHJDDataN routine then joins that object's fields with "*" into an HjdTsClass and
' sends it as the "ts" action. KeyPress handlers limit what can be typed, while textChanghand and
' RegexText check whole entries and restore prjvalue, the last accepted text, on bad input. The
' combo box and TextChanged handlers send nothing while m_bInit is False.
Imports System.Drawing.Imaging
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports ProjectXmlAndImge
Imports RevitDevHelper.AWall
Imports System.Text.RegularExpressions
Partial Public Class HjdDrawForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The preview picture is loaded from m_ResPath plus the chosen name plus ".jpg" through
    ''' DecryptClass.DecryptImg before the m_bInit check, so the picture follows the combo box even
    ''' before initialisation; everything after the check runs only once m_bInit is True.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox.SelectedIndexChanged
        Dim imgStr As String = m_ResPath & ComboBox.Text & ".jpg"
        PictureBox1.Image = DecryptClass.DecryptImg(imgStr)
        If m_bInit = False Then
            Exit Sub
        End If
        ' All eight type panels are hidden here, and nothing in this method shows one again.
        PanelType1.Visible = False
        PanelType2.Visible = False
        PanelType3.Visible = False
        PanelType4.Visible = False
        PanelType5.Visible = False
        PanelType6.Visible = False
        PanelType7.Visible = False
        PanelType8.Visible = False
        ' The combo choice is stored separately for each tab, keyed on the visible tab caption, so
        ' each of the five tabs keeps its own last selection. A caption matching none of these
        ' strings stores nothing but still raises the event below.
        Select Case TabControl.SelectedTab.Text
            Case "梁后浇带"
                m_ComboBoxSelect_1 = ComboBox.Text
            Case "顶板后浇带"
                m_ComboBoxSelect_2 = ComboBox.Text
            Case "墙后浇带"
                m_ComboBoxSelect_3 = ComboBox.Text
            Case "筏板后浇带"
                m_ComboBoxSelect_4 = ComboBox.Text
            Case "基础梁后浇带"
                m_ComboBoxSelect_5 = ComboBox.Text
        End Select
        ' FunStr must be set before Raise because the handler reads it when the event is
        ' processed.
        m_Handler.FunStr = "ccbChanged"
        m_ExEvent.Raise()
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Button4 and Button3 only post an action name and check no form state first.
        m_Handler.FunStr = "selectHJDType"
        m_ExEvent.Raise()
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        m_Handler.FunStr = "selectAllHJDType"
        m_ExEvent.Raise()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' m_BZLX is set before the check, so it stays 1 even when the click is rejected because a
        ' type box is empty.
        m_BZLX = 1
        ' TextBox_1, TextBox_2 and TextBox_3 must all be non-empty; otherwise a prompt is shown
        ' and no creation is requested.
        If TextBox_1.Text = "" OrElse TextBox_2.Text = "" OrElse TextBox_3.Text = "" Then
            MsgBox("梁板墙后浇带类型未选择。", , "提示")
            Exit Sub
        End If

        m_Handler.FunStr = "CreateHJD"
        m_ExEvent.Raise()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Both buttons post the same "CreateHJD" action, so m_BZLX (1 or 2) is the only value
        ' these two clicks set differently. This button requires only TextBox_4 and TextBox_5.
        m_BZLX = 2
        If TextBox_4.Text = "" OrElse TextBox_5.Text = "" Then
            MsgBox("底板后浇带类型未选择。", , "提示")
            Exit Sub
        End If

        m_Handler.FunStr = "CreateHJD"
        m_ExEvent.Raise()
    End Sub

    Private Sub TextBox_T1_1_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T1_1.TextChanged
        ' While m_bInit is False the change is ignored, leaving both the data object and the
        ' preview untouched.
        If m_bInit = False Then
            Exit Sub
        End If
        ' ChangeValue replaces only the m_TabIndex slot of the comma list in zjk. For example, zjk
        ' "800,800,800,800,800" with m_TabIndex 2 and text "900" becomes "800,800,900,800,800".
        ChangeValue(HJDData1.zjk, TextBox_T1_1.Text, m_TabIndex)
        ' After one field is updated, the whole object is sent again as a preview, so the preview
        ' carries every field and not only the edited one.
        SetHJDData1()
    End Sub
    Private Sub TextBox_T2_1_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T2_1.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ' Panel 2 boxes feed zjk, jk1, jk2, txg and pd, the same five fields SetHJDData2 joins.
        ChangeValue(HJDData2.zjk, TextBox_T2_1.Text, m_TabIndex)
        SetHJDData2()
    End Sub
    Private Sub TextBox_T2_3_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T2_3.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData2.jk1, TextBox_T2_3.Text, m_TabIndex)
        SetHJDData2()
    End Sub
    Private Sub TextBox_T2_4_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T2_4.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData2.jk2, TextBox_T2_4.Text, m_TabIndex)
        SetHJDData2()
    End Sub
    Private Sub TextBox_T2_5_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T2_5.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData2.txg, TextBox_T2_5.Text, m_TabIndex)
        SetHJDData2()
    End Sub
    Private Sub TextBox_T2_6_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T2_6.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData2.pd, TextBox_T2_6.Text, m_TabIndex)
        SetHJDData2()
    End Sub

    Private Sub TextBox_T3_1_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T3_1.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ' Panel 3 boxes feed zjk, jg1 and jk1, exactly the three fields SetHJDData3 joins.
        ChangeValue(HJDData3.zjk, TextBox_T3_1.Text, m_TabIndex)
        SetHJDData3()
    End Sub
    Private Sub TextBox_T3_3_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T3_3.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ' jg1 comes from an h/n box whose KeyPress admits "/" and "h", and the text goes into the
        ' list slot as typed, e.g. "h/3".
        ChangeValue(HJDData3.jg1, TextBox_T3_3.Text, m_TabIndex)
        SetHJDData3()
    End Sub
    Private Sub TextBox_T3_4_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T3_4.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData3.jk1, TextBox_T3_4.Text, m_TabIndex)
        SetHJDData3()
    End Sub

    Private Sub TextBox_T4_1_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T4_1.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ' Panel 4 feeds seven fields, matching the seven parts SetHJDData4 joins.
        ChangeValue(HJDData4.zjk, TextBox_T4_1.Text, m_TabIndex)
        SetHJDData4()
    End Sub
    Private Sub TextBox_T4_3_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T4_3.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData4.jg1, TextBox_T4_3.Text, m_TabIndex)
        SetHJDData4()
    End Sub
    Private Sub TextBox_T4_4_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T4_4.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData4.jk1, TextBox_T4_4.Text, m_TabIndex)
        SetHJDData4()
    End Sub
    Private Sub TextBox_T4_5_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T4_5.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData4.jk2, TextBox_T4_5.Text, m_TabIndex)
        SetHJDData4()
    End Sub
    Private Sub TextBox_T4_6_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T4_6.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData4.jk3, TextBox_T4_6.Text, m_TabIndex)
        SetHJDData4()
    End Sub
    Private Sub TextBox_T4_7_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T4_7.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData4.txg, TextBox_T4_7.Text, m_TabIndex)
        SetHJDData4()
    End Sub
    Private Sub TextBox_T4_8_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T4_8.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData4.pd, TextBox_T4_8.Text, m_TabIndex)
        SetHJDData4()
    End Sub

    Private Sub TextBox_T5_1_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T5_1.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ' Panel 5 feeds zjk, jg1, jg2 and jk1. jg1 and jg2 come from h/n boxes.
        ChangeValue(HJDData5.zjk, TextBox_T5_1.Text, m_TabIndex)
        SetHJDData5()
    End Sub
    Private Sub TextBox_T5_3_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T5_3.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData5.jg1, TextBox_T5_3.Text, m_TabIndex)
        SetHJDData5()
    End Sub
    Private Sub TextBox_T5_4_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T5_4.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData5.jg2, TextBox_T5_4.Text, m_TabIndex)
        SetHJDData5()
    End Sub
    Private Sub TextBox_T5_5_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T5_5.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData5.jk1, TextBox_T5_5.Text, m_TabIndex)
        SetHJDData5()
    End Sub

    Private Sub TextBox_T6_1_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T6_1.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ' Panel 6 feeds eight fields, the most of any panel, and all eight appear in SetHJDData6.
        ChangeValue(HJDData6.zjk, TextBox_T6_1.Text, m_TabIndex)
        SetHJDData6()
    End Sub
    Private Sub TextBox_T6_3_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T6_3.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData6.jg1, TextBox_T6_3.Text, m_TabIndex)
        SetHJDData6()
    End Sub
    Private Sub TextBox_T6_4_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T6_4.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData6.jg2, TextBox_T6_4.Text, m_TabIndex)
        SetHJDData6()
    End Sub
    Private Sub TextBox_T6_5_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T6_5.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData6.jk1, TextBox_T6_5.Text, m_TabIndex)
        SetHJDData6()
    End Sub
    Private Sub TextBox_T6_6_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T6_6.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData6.jk2, TextBox_T6_6.Text, m_TabIndex)
        SetHJDData6()
    End Sub
    Private Sub TextBox_T6_7_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T6_7.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData6.jk3, TextBox_T6_7.Text, m_TabIndex)
        SetHJDData6()
    End Sub
    Private Sub TextBox_T6_8_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T6_8.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData6.txg, TextBox_T6_8.Text, m_TabIndex)
        SetHJDData6()
    End Sub
    Private Sub TextBox_T6_9_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T6_9.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData6.pd, TextBox_T6_9.Text, m_TabIndex)
        SetHJDData6()
    End Sub

    Private Sub TextBox_T7_1_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T7_1.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ' Panels 7 and 8 feed the same six fields and differ only in the key their Set routine
        ' passes to HjdTsClass.
        ChangeValue(HJDData7.zjk, TextBox_T7_1.Text, m_TabIndex)
        SetHJDData7()
    End Sub
    Private Sub TextBox_T7_3_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T7_3.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData7.jg1, TextBox_T7_3.Text, m_TabIndex)
        SetHJDData7()
    End Sub
    Private Sub TextBox_T7_4_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T7_4.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData7.jk1, TextBox_T7_4.Text, m_TabIndex)
        SetHJDData7()
    End Sub
    Private Sub TextBox_T7_5_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T7_5.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData7.jk2, TextBox_T7_5.Text, m_TabIndex)
        SetHJDData7()
    End Sub
    Private Sub TextBox_T7_6_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T7_6.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData7.txg, TextBox_T7_6.Text, m_TabIndex)
        SetHJDData7()
    End Sub
    Private Sub TextBox_T7_7_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T7_7.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData7.pd, TextBox_T7_7.Text, m_TabIndex)
        SetHJDData7()
    End Sub

    Private Sub TextBox_T8_1_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T8_1.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData8.zjk, TextBox_T8_1.Text, m_TabIndex)
        SetHJDData8()
    End Sub
    Private Sub TextBox_T8_3_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T8_3.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData8.jg1, TextBox_T8_3.Text, m_TabIndex)
        SetHJDData8()
    End Sub
    Private Sub TextBox_T8_4_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T8_4.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData8.jk1, TextBox_T8_4.Text, m_TabIndex)
        SetHJDData8()
    End Sub
    Private Sub TextBox_T8_5_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T8_5.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData8.jk2, TextBox_T8_5.Text, m_TabIndex)
        SetHJDData8()
    End Sub
    Private Sub TextBox_T8_6_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T8_6.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData8.txg, TextBox_T8_6.Text, m_TabIndex)
        SetHJDData8()
    End Sub
    Private Sub TextBox_T8_7_TextChanged(sender As Object, e As EventArgs) Handles TextBox_T8_7.TextChanged
        If m_bInit = False Then
            Exit Sub
        End If
        ChangeValue(HJDData8.pd, TextBox_T8_7.Text, m_TabIndex)
        SetHJDData8()
    End Sub
    ''' <summary>
    ''' textChang和textBox_KeyPress事件处理函数
    ''' </summary>
    ''' <param name="TextBox">事件处理 所针对的文本框</param>
    ''' <param name="HJDData">更新的后浇带对象数据</param>
    ''' <param name="type">更新的后浇带子项</param>
    Public Function textChanghand(TextBox As System.Windows.Forms.TextBox, HJDData As HjdDataClass, type As String) As Boolean
        ' Before initialisation the method returns False and leaves both the box and the data
        ' unchanged.
        If m_bInit = False Then
            Return False
        End If
        Dim val As String = ""
        ' Empty text is treated like bad text: a prompt is shown and the box reverts to prjvalue.
        If TextBox.Text <> "" Then
            ' Non-numeric text is checked against the rules listed in the box's Tag, separated by
            ' ";". A Tag entry of "h" selects the h/n pattern in RegexText.
            If TextBox.Tag IsNot Nothing AndAlso String.IsNullOrWhiteSpace(TextBox.Tag.ToString) = False AndAlso IsNumeric(TextBox.Text) = False Then
                Dim str As String = TextBox.Tag.ToString
                Dim strArr As String() = str.Split(";"c)
                val = TextBox.Text
                ' TextBox.Text is a property passed ByRef, so VB copies the changed value back
                ' after the call. When RegexText rejects the text, the box is therefore already
                ' reset to prjvalue.
                Dim res As Boolean = RegexText(strArr, TextBox.Text)
                ' The text is stored whether or not it passed; after a rejection, what is stored
                ' is the restored prjvalue.
                ChangeHjdData(HJDData, type, TextBox.Text)
                Return res
            ElseIf IsNumeric(TextBox.Text) AndAlso CDbl(TextBox.Text) > 0 Then
                ' The stored field is a comma list, so the typed number goes into its m_TabIndex
                ' slot and the whole list is written back. The typed text becomes prjvalue, the
                ' value restored after the next bad entry.
                val = GetValue(HJDData, type)
                ChangeValue(val, TextBox.Text, m_TabIndex)
                prjvalue = TextBox.Text
                ChangeHjdData(HJDData, type, val)
                Return True
            Else
                MsgBox("输入格式有误", , "提示")
                TextBox.Text = prjvalue
            End If
        Else
            MsgBox("输入格式有误", , "提示")
            TextBox.Text = prjvalue
        End If
        ' False is returned for every rejected entry as well as before initialisation.
        Return False
    End Function
    Private Function GetValue(hJDData As HjdDataClass, type As String) As String
        ' Keys are compared exactly as written, including the mixed-case "Jk3". An unmatched key
        ' leaves the function's result as Nothing.
        Select Case type
            Case "ZJK"
                GetValue = hJDData.zjk
            Case "JG1"
                GetValue = hJDData.jg1
            Case "JG2"
                GetValue = hJDData.jg2
            Case "JK1"
                GetValue = hJDData.jk1
            Case "JK2"
                GetValue = hJDData.jk2
            Case "Jk3"
                GetValue = hJDData.jk3
            Case "TXG"
                GetValue = hJDData.txg
            Case "PD"
                GetValue = hJDData.pd
        End Select
    End Function
    Private Sub ChangeHjdData(hJDData As HjdDataClass, type As String, val As String)

        ' This uses the same keys as GetValue, and an unmatched key changes no field.
        Select Case type
            Case "ZJK"
                hJDData.zjk = val
            Case "JG1"
                hJDData.jg1 = val
            Case "JG2"
                hJDData.jg2 = val
            Case "JK1"
                hJDData.jk1 = val
            Case "JK2"
                hJDData.jk2 = val
            Case "Jk3"
                hJDData.jk3 = val
            Case "TXG"
                hJDData.txg = val
            Case "PD"
                hJDData.pd = val
        End Select
    End Sub
    ''' <summary>
    ''' textChanghand事件中使用的正则表达式
    ''' </summary>
    ''' <param name="regArr">正则规则数组</param>
    ''' <param name="textValue">验证文本框的值</param>
    ''' <returns>是否符合规则</returns>
    Private Function RegexText(regArr() As String, ByRef textValue As String) As Boolean
        ' res starts False, so a Tag with no "h" entry fails the check without showing any prompt.
        Dim res As Boolean = False
        ' The pattern accepts a lowercase "h", a slash and a positive whole number without a
        ' leading zero. "h/3" and "h/12" match; "h/0", "h/03" and "h3" do not.
        Dim regStr As String = "^(h)(\/)([1-9]\d*)$"
        Dim reg As Regex = New Regex(regStr)

        For Each str As String In regArr
            ' Only the "h" rule is recognised, and other Tag entries are skipped. On a miss the
            ' prompt appears, textValue reverts to prjvalue and the loop continues, so a repeated
            ' "h" entry prompts again.
            Select Case (str.ToLower)
                Case "h"
                    If reg.IsMatch(textValue) Then
                        ' A match becomes the new prjvalue, the value that later failures roll
                        ' back to.
                        prjvalue = textValue
                        res = True
                    Else
                        MsgBox("输入格式有误", MsgBoxStyle.Information, "提示")
                        textValue = prjvalue
                    End If
            End Select
            ' The first passing rule ends the loop, so later entries are not examined.
            If res Then
                Exit For
            End If
        Next
        Return res

    End Function

    Private Sub SetHJDData1()
        ' The tab 1 preview carries only zjk, sent under "hjd_JXHJD".
        Dim HJDDatastr = HJDData1.zjk
        Dim ts As HjdTsClass = New HjdTsClass("hjd_JXHJD", HJDDatastr)
        ' HjdTs is set together with FunStr before Raise, so the handler finds both when it runs.
        m_Handler.FunStr = "ts"
        m_Handler.HjdTs = ts
        m_ExEvent.Raise()
    End Sub
    Private Sub SetHJDData2()
        ' The order is zjk, jk1, jk2, txg, pd. Fields "a", "b", "c", "d", "e" give "a*b*c*d*e",
        ' and each part is itself a comma list. The key "hjd_JXHJD" is the same one tab 1 uses
        ' with a single part.
        Dim HJDDatastr = HJDData2.zjk & "*" & HJDData2.jk1 & "*" & HJDData2.jk2 & "*" & HJDData2.txg & "*" & HJDData2.pd
        Dim ts As HjdTsClass = New HjdTsClass("hjd_JXHJD", HJDDatastr)
        m_Handler.FunStr = "ts"
        m_Handler.HjdTs = ts
        m_ExEvent.Raise()
    End Sub
    Private Sub SetHJDData3()
        ' Three parts, zjk*jg1*jk1, are sent under "hjd_JTXHJD".
        Dim HJDDatastr = HJDData3.zjk & "*" & HJDData3.jg1 & "*" & HJDData3.jk1
        Dim ts As HjdTsClass = New HjdTsClass("hjd_JTXHJD", HJDDatastr)
        m_Handler.FunStr = "ts"
        m_Handler.HjdTs = ts
        m_ExEvent.Raise()
    End Sub
    Private Sub SetHJDData4()
        ' Seven parts in field order zjk, jg1, jk1, jk2, jk3, txg, pd are sent under
        ' "hjd_JTXXCHJD".
        Dim HJDDatastr = HJDData4.zjk & "*" & HJDData4.jg1 & "*" & HJDData4.jk1 & "*" & HJDData4.jk2 & "*" & HJDData4.jk3 & "*" & HJDData4.txg & "*" & HJDData4.pd
        Dim ts As HjdTsClass = New HjdTsClass("hjd_JTXXCHJD", HJDDatastr)
        m_Handler.FunStr = "ts"
        m_Handler.HjdTs = ts
        m_ExEvent.Raise()
    End Sub

    Private Sub SetHJDData5()
        ' Four parts, zjk*jg1*jg2*jk1, are sent under "hjd_SZXHJD".
        Dim HJDDatastr = HJDData5.zjk & "*" & HJDData5.jg1 & "*" & HJDData5.jg2 & "*" & HJDData5.jk1
        Dim ts As HjdTsClass = New HjdTsClass("hjd_SZXHJD", HJDDatastr)
        m_Handler.FunStr = "ts"
        m_Handler.HjdTs = ts
        m_ExEvent.Raise()
    End Sub
    Private Sub SetHJDData6()
        ' Eight parts, all fields including both jg entries, are sent under "hjd_SZXXCHJD".
        Dim HJDDatastr = HJDData6.zjk & "*" & HJDData6.jg1 & "*" & HJDData6.jg2 & "*" & HJDData6.jk1 & "*" & HJDData6.jk2 & "*" & HJDData6.jk3 & "*" & HJDData6.txg & "*" & HJDData6.pd
        Dim ts As HjdTsClass = New HjdTsClass("hjd_SZXXCHJD", HJDDatastr)
        m_Handler.FunStr = "ts"
        m_Handler.HjdTs = ts
        m_ExEvent.Raise()
    End Sub

    Private Sub SetHJDData7()
        ' Six parts, zjk*jg1*jk1*jk2*txg*pd, are sent under "hjd_XCNJHJD".
        Dim HJDDatastr = HJDData7.zjk & "*" & HJDData7.jg1 & "*" & HJDData7.jk1 & "*" & HJDData7.jk2 & "*" & HJDData7.txg & "*" & HJDData7.pd
        Dim ts As HjdTsClass = New HjdTsClass("hjd_XCNJHJD", HJDDatastr)
        m_Handler.FunStr = "ts"
        m_Handler.HjdTs = ts
        m_ExEvent.Raise()
    End Sub
    Private Sub SetHJDData8()
        ' These are the same six parts as SetHJDData7; only the key "hjd_XCWJHJD" differs.
        Dim HJDDatastr = HJDData8.zjk & "*" & HJDData8.jg1 & "*" & HJDData8.jk1 & "*" & HJDData8.jk2 & "*" & HJDData8.txg & "*" & HJDData8.pd
        Dim ts As HjdTsClass = New HjdTsClass("hjd_XCWJHJD", HJDDatastr)
        m_Handler.FunStr = "ts"
        m_Handler.HjdTs = ts
        m_ExEvent.Raise()
    End Sub

    ''' <summary>
    ''' value is a five-entry comma list updated in place through ByRef. updateIndex must be 0 to 4,
    ''' and a non-empty value needs at least five entries.
    ''' </summary>
    Private Sub ChangeValue(ByRef value As String, updateV As String, updateIndex As Integer)
        If value = "" Then
            ' An empty value becomes five zero entries, and updateV is not written on that call.
            value = "0,0,0,0,0"
        Else
            Dim newValue As String = ""
            Dim valueArr = value.Split(","c)
            valueArr(updateIndex) = updateV
            Dim i As Integer = 0
            ' The list is rebuilt from exactly the first five entries, with commas between them
            ' and none after the fifth. For example, "1,2,3,4,5,6" with updateIndex 0 and "9"
            ' becomes "9,2,3,4,5".
            Do While i < 5
                newValue += valueArr(i)
                If i = 4 Then Exit Do
                newValue += ","
                i = i + 1
            Loop
            value = newValue
        End If
    End Sub
    ''' <summary>
    ''' An h/n text becomes a negative number string: "h/3" gives "-3", text without "/" is left as
    ''' it is, and a non-numeric tail such as in "h/x" gives "".
    ''' </summary>
    Public Sub ConvertValue(ByRef value As String)
        Dim index As Integer = -1
        index = value.LastIndexOf("/"c)
        If index = -1 Then
            Return
        End If
        value = value.Substring(index + 1)
        value = "-" & value
        ' The numeric check runs after the sign is added, so "h/" yields "-", which fails and
        ' becomes "".
        If IsNumeric(value) = False Then
            value = ""
        End If
    End Sub
    Private Function GetHJDLX(idstr As String) As String
        ' idstr is an element id as decimal text. An empty string returns "" at once, and
        ' non-numeric text makes CInt throw.
        If idstr = "" Then Return ""
        GetHJDLX = ""
        Dim element As Element = Nothing
        element = doc.GetElement(New ElementId(CInt(idstr)))
        If element IsNot Nothing Then
            ' The element's "截面类型" parameter is read through GetProperValue and the fixed suffix
            ' "后浇带" is appended. A missing element gives "".
            GetHJDLX = RevitLibIxreVik.RevitDBOClass.GetProperValue(element, doc, "截面类型")
            GetHJDLX += "后浇带"
        Else
            GetHJDLX = ""
        End If
    End Function


    Private Sub TextBox_T1_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T1_1.KeyPress
        ' Only digits and Backspace reach the box; setting Handled swallows every other key.
        ' Because decimal points and minus signs cannot be typed, these boxes take whole numbers.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T2_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T2_1.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T2_3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T2_3.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T2_4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T2_4.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T2_5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T2_5.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T2_6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T2_6.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T3_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T3_1.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T3_3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T3_3.KeyPress
        ' This h/n box also admits "/", "H" and "h" so that a ratio such as "h/3" can be typed.
        ' Character order is left to later checks.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) AndAlso e.KeyChar <> "/"c AndAlso e.KeyChar <> "H"c AndAlso e.KeyChar <> "h"c Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T3_4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T3_4.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T4_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T4_1.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T4_3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T4_3.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) AndAlso e.KeyChar <> "/"c AndAlso e.KeyChar <> "H"c AndAlso e.KeyChar <> "h"c Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T4_4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T4_4.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T4_5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T4_5.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T4_6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T4_6.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T4_7_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T4_7.KeyPress, TextBox_T4_8.KeyPress,
            TextBox_T5_1.KeyPress, TextBox_T5_5.KeyPress, TextBox_T6_1.KeyPress, TextBox_T6_5.KeyPress, TextBox_T6_6.KeyPress,
            TextBox_T6_7.KeyPress, TextBox_T6_8.KeyPress, TextBox_T6_9.KeyPress, TextBox_T7_1.KeyPress, TextBox_T7_4.KeyPress,
            TextBox_T7_5.KeyPress, TextBox_T7_6.KeyPress, TextBox_T7_7.KeyPress, TextBox_T8_1.KeyPress, TextBox_T8_4.KeyPress,
            TextBox_T8_5.KeyPress, TextBox_T8_6.KeyPress, TextBox_T8_7.KeyPress
        ' One handler is shared by the remaining plain-number boxes of panels 4 to 8, using the
        ' same digits-and-Backspace rule as the single-box handlers above.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox_T5_3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox_T5_3.KeyPress, TextBox_T5_4.KeyPress,
            TextBox_T6_3.KeyPress, TextBox_T6_4.KeyPress, TextBox_T7_3.KeyPress, TextBox_T8_3.KeyPress
        ' The "h/n" boxes (Tag "h"), as TextBox_T3_3 and TextBox_T4_3.
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> ChrW(Keys.Back) AndAlso e.KeyChar <> "/"c AndAlso e.KeyChar <> "H"c AndAlso e.KeyChar <> "h"c Then
            e.Handled = True
        End If
    End Sub
    Private Sub HjdDrawForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Hjd.Execute registers this window in PubModule.m_Handler, and the commands open theirs only while none is: closing it frees them.
        If FuncIxreVik.PubModule.m_Handler.m_Form Is Me Then FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
    End Sub


End Class
